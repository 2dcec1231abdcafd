Public Class frmSobre

    ''' <summary>
    ''' The version shown is the program's own, as in the main window's title.
    ''' </summary>
    Private Sub frmSobre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersao.Text = "Versão " & Application.ProductVersion
    End Sub

End Class
