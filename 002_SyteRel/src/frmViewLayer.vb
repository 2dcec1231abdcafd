Public Class frmViewLayer

    Public Sub New(ByVal QuemChamaViewLayer As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        QuemChama = QuemChamaViewLayer

    End Sub

    Dim QuemChama As Integer
    Private Sub Fr_ViewLayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 0 = MdiParent inicial
        ' 1 = Child individuais (Ue_RECH, CATP, Hydro, UF)
        ' 2 = Child Brisa
        ' 3 = SyteRel

        Select Case QuemChama
            ' Caller 0 passes 3 as the last argument, callers 1 to 3 pass 1; any other QuemChama
            ' value matches no case and leaves ListLayer empty.
            Case 0 : AtualizaListaLayers_List(ListLayer, True, QuemChama, False, 3)
            Case 1, 2, 3 : AtualizaListaLayers_List(ListLayer, True, QuemChama, False, 1)
        End Select
        ListLayer.Sorted = True
    End Sub
End Class
