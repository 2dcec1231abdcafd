Imports System.IO
Imports System.Reflection
Imports SyteRel.Comum
Imports TatukGIS.NDK

''' <summary>
''' The main window as the program runs it: its default instance, shown, on a new project made from
''' the template in a temporary folder. The tests of its jobs inherit this.
''' </summary>
Public MustInherit Class JanelaPrincipalTeste
    Implements IDisposable

    Protected ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "SyteRel_" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly F As frmPrincipal
    Protected ReadOnly Avisos As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(Pasta)
        BancoDeTeste.Novo(Path.Combine(Pasta, BcoVazio))
        PathBancos = Pasta & Path.DirectorySeparatorChar
        WorkPath = Pasta & Path.DirectorySeparatorChar
        WorkBco = Path.Combine(Pasta, "Work.OutLSDB")
        CnxString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & WorkBco
        flagPrecisaSalvar = False
        F = Global.SyteRel.My.MyProject.Forms.frmPrincipal
        F.Show()
        Application.DoEvents()
        ' 1 map unit a pixel, the map origin in the middle of the window.
        F.GIS.VisibleExtent = TGIS_Utils.GisExtent(-100, -100, 100, 100)
        F.GIS.Zoom = 1
    End Sub

    ''' Closes the windows a test left open; the drawing tool, module state, is put back to none.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Janela As Form In Application.OpenForms.Cast(Of Form)().Where(Function(X) X IsNot F).ToList()
            Janela.Close()
        Next
        FlagDesenha = Flag.NaoDesenha
        flagPrecisaSalvar = False
        If Not F.IsDisposed Then Dialogos(Sub(D) D.DialogResult = DialogResult.No, AddressOf F.Close)
        Directory.Delete(Pasta, True)
    End Sub

    ''' Answers Mono's file dialog D of Dlg with the file Nome (its name box and its Open/Save button).
    Protected Sub Arquivo(ByVal Dlg As FileDialog, ByVal Nome As String)
        Dim Campo = Function(Membro As String) GetType(FileDialog).GetField(Membro, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dlg)
        CType(Campo("fileNameComboBox"), ComboBox).Text = Nome
        CType(Campo("openSaveButton"), Button).PerformClick()
    End Sub

    ''' A click on a toolbar button, as TBar hands it to TBar_ButtonClick.
    Protected Sub Botao(ByVal B As ToolBarButton)
        F.TBar.GetType().GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.TBar, {New ToolBarButtonClickEventArgs(B)})
    End Sub

    ''' A press and release on the map at a point of the map (1 map unit a pixel, all points shifted alike).
    Protected Sub Clique(ByVal X As Integer, ByVal Y As Integer, Optional ByVal Botao As MouseButtons = MouseButtons.Left)
        Dim E As New MouseEventArgs(Botao, 1, F.GIS.ClientSize.Width \ 2 + X, F.GIS.ClientSize.Height \ 2 - Y, 0)
        For Each Nome As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.GIS, {E})
        Next
    End Sub

    ''' A layer of shapes of one type, one shape for each list of points, on the map.
    Protected Function Camada(ByVal Nome As String, ByVal Tipo As TGIS_ShapeType, ByVal ParamArray Formas()() As Double) As TGIS_LayerVector
        Dim Lay As New TGIS_LayerVector With {.Name = Nome}
        F.GIS.Add(Lay)
        For Each Pts As Double() In Formas
            Dim S As TGIS_Shape = Lay.CreateShape(Tipo)
            S.AddPart()
            For I As Integer = 0 To Pts.Length - 1 Step 2
                S.AddPoint(TGIS_Utils.GisPoint(Pts(I), Pts(I + 1)))
            Next
        Next
        Return Lay
    End Function
End Class
