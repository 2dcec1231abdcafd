''' <summary>
''' Groups a t_DadNpto node with two t_DadNlnk link lists, which start empty, and four Double values
''' that start at zero.
''' </summary>
Public Class NodeProblem
    Public Node As t_DadNpto
    Public ArrayLinkAdd As New List(Of t_DadNlnk)
    Public ArrayLinkSub As New List(Of t_DadNlnk)
    Public FO As Double
    Public FO1 As Double
    Public FO2 As Double
    Public FO3 As Double
End Class
