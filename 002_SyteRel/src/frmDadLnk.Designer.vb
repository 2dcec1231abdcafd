<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDadLnk
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.botCancelar = New System.Windows.Forms.Button()
        Me.botOk = New System.Windows.Forms.Button()
        Me.grpOutorga = New System.Windows.Forms.GroupBox()
        Me.LblNome = New System.Windows.Forms.Label()
        Me.TxtNome = New System.Windows.Forms.TextBox()
        Me.LblQref = New System.Windows.Forms.Label()
        Me.TxtQref = New System.Windows.Forms.TextBox()
        Me.LblQrestr = New System.Windows.Forms.Label()
        Me.TxtQrestr = New System.Windows.Forms.TextBox()
        Me.tabQual = New System.Windows.Forms.TabControl()
        Me.tabCarac = New System.Windows.Forms.TabPage()
        Me.sprCarac = New FarPoint.Win.Spread.FpSpread()
        Me.sprCarac_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tabColiFosf = New System.Windows.Forms.TabPage()
        Me.sprColiFosf = New FarPoint.Win.Spread.FpSpread()
        Me.sprColiFosf_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tabDboOd = New System.Windows.Forms.TabPage()
        Me.sprDboOd = New FarPoint.Win.Spread.FpSpread()
        Me.sprDboOd_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tabAlgas = New System.Windows.Forms.TabPage()
        Me.sprAlgas = New FarPoint.Win.Spread.FpSpread()
        Me.sprAlgas_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tabNitro = New System.Windows.Forms.TabPage()
        Me.sprNitro = New FarPoint.Win.Spread.FpSpread()
        Me.sprNitro_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.grpOutorga.SuspendLayout()
        Me.tabQual.SuspendLayout()
        Me.tabCarac.SuspendLayout()
        CType(Me.sprCarac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprCarac_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabColiFosf.SuspendLayout()
        CType(Me.sprColiFosf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprColiFosf_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDboOd.SuspendLayout()
        CType(Me.sprDboOd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprDboOd_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAlgas.SuspendLayout()
        CType(Me.sprAlgas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprAlgas_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabNitro.SuspendLayout()
        CType(Me.sprNitro, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprNitro_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'botCancelar
        '
        Me.botCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botCancelar.Location = New System.Drawing.Point(501, 382)
        Me.botCancelar.Name = "botCancelar"
        Me.botCancelar.Size = New System.Drawing.Size(80, 24)
        Me.botCancelar.TabIndex = 3
        Me.botCancelar.Text = "Cancelar"
        '
        'botOk
        '
        Me.botOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.botOk.Location = New System.Drawing.Point(413, 382)
        Me.botOk.Name = "botOk"
        Me.botOk.Size = New System.Drawing.Size(80, 24)
        Me.botOk.TabIndex = 2
        Me.botOk.Text = "Ok"
        '
        'grpOutorga
        '
        Me.grpOutorga.Controls.Add(Me.LblNome)
        Me.grpOutorga.Controls.Add(Me.TxtNome)
        Me.grpOutorga.Controls.Add(Me.LblQref)
        Me.grpOutorga.Controls.Add(Me.TxtQref)
        Me.grpOutorga.Controls.Add(Me.LblQrestr)
        Me.grpOutorga.Controls.Add(Me.TxtQrestr)
        Me.grpOutorga.Location = New System.Drawing.Point(3, 6)
        Me.grpOutorga.Name = "grpOutorga"
        Me.grpOutorga.Size = New System.Drawing.Size(578, 56)
        Me.grpOutorga.TabIndex = 0
        Me.grpOutorga.TabStop = False
        Me.grpOutorga.Text = "Outorga"
        '
        'LblNome
        '
        Me.LblNome.AutoSize = True
        Me.LblNome.Location = New System.Drawing.Point(10, 25)
        Me.LblNome.Name = "LblNome"
        Me.LblNome.Size = New System.Drawing.Size(38, 13)
        Me.LblNome.TabIndex = 3
        Me.LblNome.Text = "Nome:"
        '
        'TxtNome
        '
        Me.TxtNome.Location = New System.Drawing.Point(52, 21)
        Me.TxtNome.MaxLength = 50
        Me.TxtNome.Name = "TxtNome"
        Me.TxtNome.Size = New System.Drawing.Size(100, 20)
        Me.TxtNome.TabIndex = 0
        '
        'LblQref
        '
        Me.LblQref.AutoSize = True
        Me.LblQref.Location = New System.Drawing.Point(166, 25)
        Me.LblQref.Name = "LblQref"
        Me.LblQref.Size = New System.Drawing.Size(110, 13)
        Me.LblQref.TabIndex = 4
        Me.LblQref.Text = "Vazão de referência (m³/s):"
        '
        'TxtQref
        '
        Me.TxtQref.Location = New System.Drawing.Point(322, 21)
        Me.TxtQref.Name = "TxtQref"
        Me.TxtQref.Size = New System.Drawing.Size(70, 20)
        Me.TxtQref.TabIndex = 1
        '
        'LblQrestr
        '
        Me.LblQrestr.AutoSize = True
        Me.LblQrestr.Location = New System.Drawing.Point(402, 25)
        Me.LblQrestr.Name = "LblQrestr"
        Me.LblQrestr.Size = New System.Drawing.Size(110, 13)
        Me.LblQrestr.TabIndex = 5
        Me.LblQrestr.Text = "Vazão restrita (m³/s):"
        '
        'TxtQrestr
        '
        Me.TxtQrestr.Location = New System.Drawing.Point(512, 21)
        Me.TxtQrestr.Name = "TxtQrestr"
        Me.TxtQrestr.Size = New System.Drawing.Size(60, 20)
        Me.TxtQrestr.TabIndex = 2
        '
        'tabQual
        '
        Me.tabQual.Controls.Add(Me.tabCarac)
        Me.tabQual.Controls.Add(Me.tabColiFosf)
        Me.tabQual.Controls.Add(Me.tabDboOd)
        Me.tabQual.Controls.Add(Me.tabAlgas)
        Me.tabQual.Controls.Add(Me.tabNitro)
        Me.tabQual.Location = New System.Drawing.Point(3, 70)
        Me.tabQual.Name = "tabQual"
        Me.tabQual.SelectedIndex = 0
        Me.tabQual.Size = New System.Drawing.Size(578, 304)
        Me.tabQual.TabIndex = 1
        '
        'tabCarac
        '
        Me.tabCarac.Controls.Add(Me.sprCarac)
        Me.tabCarac.Name = "tabCarac"
        Me.tabCarac.TabIndex = 0
        Me.tabCarac.Text = "Características"
        '
        'sprCarac
        '
        Me.sprCarac.About = "2.5.2009.2005"
        Me.sprCarac.AccessibleDescription = ""
        Me.sprCarac.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprCarac.EditModeReplace = True
        Me.sprCarac.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprCarac.Name = "sprCarac"
        Me.sprCarac.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprCarac_Sheet1})
        Me.sprCarac.TabIndex = 0
        Me.sprCarac.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'tabColiFosf
        '
        Me.tabColiFosf.Controls.Add(Me.sprColiFosf)
        Me.tabColiFosf.Name = "tabColiFosf"
        Me.tabColiFosf.TabIndex = 1
        Me.tabColiFosf.Text = "Coliformes e fósforo"
        '
        'sprColiFosf
        '
        Me.sprColiFosf.About = "2.5.2009.2005"
        Me.sprColiFosf.AccessibleDescription = ""
        Me.sprColiFosf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprColiFosf.EditModeReplace = True
        Me.sprColiFosf.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprColiFosf.Name = "sprColiFosf"
        Me.sprColiFosf.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprColiFosf_Sheet1})
        Me.sprColiFosf.TabIndex = 0
        Me.sprColiFosf.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'tabDboOd
        '
        Me.tabDboOd.Controls.Add(Me.sprDboOd)
        Me.tabDboOd.Name = "tabDboOd"
        Me.tabDboOd.TabIndex = 2
        Me.tabDboOd.Text = "DBO e OD"
        '
        'sprDboOd
        '
        Me.sprDboOd.About = "2.5.2009.2005"
        Me.sprDboOd.AccessibleDescription = ""
        Me.sprDboOd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprDboOd.EditModeReplace = True
        Me.sprDboOd.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprDboOd.Name = "sprDboOd"
        Me.sprDboOd.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprDboOd_Sheet1})
        Me.sprDboOd.TabIndex = 0
        Me.sprDboOd.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'tabAlgas
        '
        Me.tabAlgas.Controls.Add(Me.sprAlgas)
        Me.tabAlgas.Name = "tabAlgas"
        Me.tabAlgas.TabIndex = 3
        Me.tabAlgas.Text = "Algas"
        '
        'sprAlgas
        '
        Me.sprAlgas.About = "2.5.2009.2005"
        Me.sprAlgas.AccessibleDescription = ""
        Me.sprAlgas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprAlgas.EditModeReplace = True
        Me.sprAlgas.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprAlgas.Name = "sprAlgas"
        Me.sprAlgas.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprAlgas_Sheet1})
        Me.sprAlgas.TabIndex = 0
        Me.sprAlgas.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'tabNitro
        '
        Me.tabNitro.Controls.Add(Me.sprNitro)
        Me.tabNitro.Name = "tabNitro"
        Me.tabNitro.TabIndex = 4
        Me.tabNitro.Text = "Nitrogênio"
        '
        'sprNitro
        '
        Me.sprNitro.About = "2.5.2009.2005"
        Me.sprNitro.AccessibleDescription = ""
        Me.sprNitro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprNitro.EditModeReplace = True
        Me.sprNitro.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprNitro.Name = "sprNitro"
        Me.sprNitro.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprNitro_Sheet1})
        Me.sprNitro.TabIndex = 0
        Me.sprNitro.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'frmDadLnk
        '
        Me.AcceptButton = Me.botOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botCancelar
        Me.ClientSize = New System.Drawing.Size(586, 412)
        Me.Controls.Add(Me.grpOutorga)
        Me.Controls.Add(Me.tabQual)
        Me.Controls.Add(Me.botOk)
        Me.Controls.Add(Me.botCancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmDadLnk"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Dados do link"
        Me.grpOutorga.ResumeLayout(False)
        Me.grpOutorga.PerformLayout()
        CType(Me.sprCarac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprCarac_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCarac.ResumeLayout(False)
        CType(Me.sprColiFosf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprColiFosf_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabColiFosf.ResumeLayout(False)
        CType(Me.sprDboOd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprDboOd_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDboOd.ResumeLayout(False)
        CType(Me.sprAlgas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprAlgas_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAlgas.ResumeLayout(False)
        CType(Me.sprNitro, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprNitro_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabNitro.ResumeLayout(False)
        Me.tabQual.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents botCancelar As System.Windows.Forms.Button
    Friend WithEvents botOk As System.Windows.Forms.Button
    Friend WithEvents grpOutorga As System.Windows.Forms.GroupBox
    Friend WithEvents LblNome As System.Windows.Forms.Label
    Friend WithEvents TxtNome As System.Windows.Forms.TextBox
    Friend WithEvents LblQref As System.Windows.Forms.Label
    Friend WithEvents TxtQref As System.Windows.Forms.TextBox
    Friend WithEvents LblQrestr As System.Windows.Forms.Label
    Friend WithEvents TxtQrestr As System.Windows.Forms.TextBox
    Friend WithEvents tabQual As System.Windows.Forms.TabControl
    Friend WithEvents tabCarac As System.Windows.Forms.TabPage
    Friend WithEvents sprCarac As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprCarac_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents tabColiFosf As System.Windows.Forms.TabPage
    Friend WithEvents sprColiFosf As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprColiFosf_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents tabDboOd As System.Windows.Forms.TabPage
    Friend WithEvents sprDboOd As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprDboOd_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents tabAlgas As System.Windows.Forms.TabPage
    Friend WithEvents sprAlgas As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprAlgas_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents tabNitro As System.Windows.Forms.TabPage
    Friend WithEvents sprNitro As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprNitro_Sheet1 As FarPoint.Win.Spread.SheetView
End Class
