' Lets the user pick the map icon size and whether icons carry a label, with a live preview
' square. Load binds a bitmap to the picture box and copies the shared Tk_G settings into the
' controls. The label choice is saved to Tk_G whenever the form closes, but the size is saved only
' by OK.
Imports SyteRel.Comum

Public Class frmTamIco

    Private G As Graphics
    Dim Ret As Rectangle
    Dim Br As New SolidBrush(Color.Black)

    Private Sub BaseGis_FrTamIco_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Tk_G.ComLabel = RBotCom.Checked
    End Sub

    Private Sub BaseGis_FrTamIco_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If G IsNot Nothing Then
            G.Dispose()
            G = Nothing
        End If
    End Sub

    Private Sub BaseGis_FrTamIco_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        G = GetGRaphicsObject(Pic)
        G.FillRectangle(Br, Ret)
        With Tk_G
            NumUpDown.Value = .IconSize
            RBotCom.Checked = .ComLabel
            RBotSem.Checked = Not .ComLabel
        End With
    End Sub

    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Tk_G.IconSize = Convert.ToInt32(NumUpDown.Value)
        Me.Close()
    End Sub

    Public Function GetGRaphicsObject(ByVal Pbox As PictureBox) As Graphics

        Dim thisBitmap As New Bitmap(Pbox.Width, Pbox.Height)
        Pbox.Image = thisBitmap
        Return Graphics.FromImage(thisBitmap)
    End Function

    Private Sub NumUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDown.ValueChanged
        G.Clear(Color.White)
        ' Each step adds two pixels to the side on top of a four-pixel base, so a value of 5 draws
        ' a 14 by 14 square at the top-left corner.
        Ret.Width = 4 + 2 * Convert.ToInt32(NumUpDown.Value)
        Ret.Height = 4 + 2 * Convert.ToInt32(NumUpDown.Value)
        G.FillRectangle(Br, Ret)
        Me.Refresh()
    End Sub
End Class
