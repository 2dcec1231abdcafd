''' <summary>
''' Holds an input dialog's outcome: the dialog result and the entered text.
''' </summary>
Public Class InputBoxResult
    Public ReturnCode As DialogResult
    Public Text As String
End Class
