Imports Xunit
Imports PelsaVex.Uteis

Public Class ControlArraysTests
    <Fact>
    Public Sub AdicionaERemoveControlesDoFormulario()
        Using F As New Form, Grp As New GroupBox
            ' Labels are added to the form they were bound to, and the text given becomes the
            ' label's Tag.
            Dim Lbls As New ControlArrays.ArrayDeLabels(F)
            Dim L1 As Label = Lbls.AddNewLabel("a")
            Lbls.AddNewLabel("b")
            Assert.Equal(2, Lbls.Count)
            Assert.Same(F, L1.Parent)
            Lbls.RemoveLbl(L1)
            Assert.Equal(1, Lbls.Count)
            ' After L1 is removed, the remaining label moves to index 0.
            Assert.Equal("b", Lbls(0).Tag)
            Lbls.RemoveTodosLbl()
            ' Removing all labels also takes them off the form.
            Assert.Equal(0, F.Controls.Count)

            Dim Pics As New ControlArrays.ArrayDePics(F)
            Dim P As PictureBox = Pics.AddNewPic(7)
            Assert.Contains(P, F.Controls.Cast(Of Control))
            Pics.RemoveTodasPic()
            Assert.Equal(0, Pics.Count)
            Assert.Equal(0, F.Controls.Count)

            Dim Chks As New ControlArrays.ArrayDeCheckBox(Grp)
            Chks.AddNewChk(1, "um")
            Dim C2 As CheckBox = Chks.AddNewChk(2, "dois")
            ' New checkboxes are checked when created.
            Assert.True(C2.Checked)
            ' The test expects the second checkbox at Y 38, which is 14 + 24.
            Assert.Equal(14 + 24, C2.Location.Y)
            Assert.Equal(2, Grp.Controls.Count)
        End Using
    End Sub
End Class
