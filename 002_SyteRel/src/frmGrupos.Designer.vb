<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGrupos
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents BtnProcessa As System.Windows.Forms.Button
    Friend WithEvents FpSpreadGrupos As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadGrupos_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents BtnGrava As System.Windows.Forms.Button
    Friend WithEvents BtnLoca As System.Windows.Forms.Button
    Friend WithEvents BtnZoomIn As System.Windows.Forms.Button
    Friend WithEvents BtnZoomOut As System.Windows.Forms.Button
    Friend WithEvents GBoxCond1 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbValor1b As System.Windows.Forms.ComboBox
    Friend WithEvents LblE1 As System.Windows.Forms.Label
    Friend WithEvents LblValor1 As System.Windows.Forms.Label
    Friend WithEvents CmbValor1a As System.Windows.Forms.ComboBox
    Friend WithEvents LblCrit1 As System.Windows.Forms.Label
    Friend WithEvents CmbCrit1 As System.Windows.Forms.ComboBox
    Friend WithEvents LblAtrib1 As System.Windows.Forms.Label
    Friend WithEvents CmbAtrib1 As System.Windows.Forms.ComboBox
    Friend WithEvents RBtnE1 As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnNAO1 As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnOU1 As System.Windows.Forms.RadioButton
    Friend WithEvents GBoxCond3 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbValor3b As System.Windows.Forms.ComboBox
    Friend WithEvents LblE3 As System.Windows.Forms.Label
    Friend WithEvents LblValor3 As System.Windows.Forms.Label
    Friend WithEvents CmbValor3a As System.Windows.Forms.ComboBox
    Friend WithEvents LblCrit3 As System.Windows.Forms.Label
    Friend WithEvents CmbCrit3 As System.Windows.Forms.ComboBox
    Friend WithEvents LblAtrib3 As System.Windows.Forms.Label
    Friend WithEvents CmbAtrib3 As System.Windows.Forms.ComboBox
    Friend WithEvents GBoxCond2 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbValor2b As System.Windows.Forms.ComboBox
    Friend WithEvents LblE2 As System.Windows.Forms.Label
    Friend WithEvents LblValor2 As System.Windows.Forms.Label
    Friend WithEvents CmbValor2a As System.Windows.Forms.ComboBox
    Friend WithEvents LblCrit2 As System.Windows.Forms.Label
    Friend WithEvents CmbCrit2 As System.Windows.Forms.ComboBox
    Friend WithEvents LblAtrib2 As System.Windows.Forms.Label
    Friend WithEvents CmbAtrib2 As System.Windows.Forms.ComboBox
    Friend WithEvents RBtnNAO2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnOU2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnE2 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlCond2 As System.Windows.Forms.Panel
    Friend WithEvents PnlCond1 As System.Windows.Forms.Panel
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LblAguarde As System.Windows.Forms.Label
    'NOTA:  o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGrupos))
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.PnlCond2 = New System.Windows.Forms.Panel
        Me.RBtnNAO2 = New System.Windows.Forms.RadioButton
        Me.RBtnOU2 = New System.Windows.Forms.RadioButton
        Me.RBtnE2 = New System.Windows.Forms.RadioButton
        Me.PnlCond1 = New System.Windows.Forms.Panel
        Me.RBtnNAO1 = New System.Windows.Forms.RadioButton
        Me.RBtnOU1 = New System.Windows.Forms.RadioButton
        Me.RBtnE1 = New System.Windows.Forms.RadioButton
        Me.GBoxCond3 = New System.Windows.Forms.GroupBox
        Me.CmbValor3b = New System.Windows.Forms.ComboBox
        Me.CmbValor3a = New System.Windows.Forms.ComboBox
        Me.CmbCrit3 = New System.Windows.Forms.ComboBox
        Me.CmbAtrib3 = New System.Windows.Forms.ComboBox
        Me.LblE3 = New System.Windows.Forms.Label
        Me.LblValor3 = New System.Windows.Forms.Label
        Me.LblCrit3 = New System.Windows.Forms.Label
        Me.LblAtrib3 = New System.Windows.Forms.Label
        Me.GBoxCond2 = New System.Windows.Forms.GroupBox
        Me.CmbValor2b = New System.Windows.Forms.ComboBox
        Me.CmbValor2a = New System.Windows.Forms.ComboBox
        Me.CmbCrit2 = New System.Windows.Forms.ComboBox
        Me.CmbAtrib2 = New System.Windows.Forms.ComboBox
        Me.LblE2 = New System.Windows.Forms.Label
        Me.LblValor2 = New System.Windows.Forms.Label
        Me.LblCrit2 = New System.Windows.Forms.Label
        Me.LblAtrib2 = New System.Windows.Forms.Label
        Me.GBoxCond1 = New System.Windows.Forms.GroupBox
        Me.CmbValor1b = New System.Windows.Forms.ComboBox
        Me.CmbValor1a = New System.Windows.Forms.ComboBox
        Me.CmbCrit1 = New System.Windows.Forms.ComboBox
        Me.CmbAtrib1 = New System.Windows.Forms.ComboBox
        Me.LblE1 = New System.Windows.Forms.Label
        Me.LblValor1 = New System.Windows.Forms.Label
        Me.LblCrit1 = New System.Windows.Forms.Label
        Me.LblAtrib1 = New System.Windows.Forms.Label
        Me.BtnProcessa = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.BtnLoca = New System.Windows.Forms.Button
        Me.BtnZoomIn = New System.Windows.Forms.Button
        Me.BtnZoomOut = New System.Windows.Forms.Button
        Me.BtnGrava = New System.Windows.Forms.Button
        Me.FpSpreadGrupos = New FarPoint.Win.Spread.FpSpread
        Me.FpSpreadGrupos_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.LblAguarde = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PnlCond2.SuspendLayout()
        Me.PnlCond1.SuspendLayout()
        Me.GBoxCond3.SuspendLayout()
        Me.GBoxCond2.SuspendLayout()
        Me.GBoxCond1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.FpSpreadGrupos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadGrupos_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(572, 392)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PnlCond2)
        Me.TabPage1.Controls.Add(Me.PnlCond1)
        Me.TabPage1.Controls.Add(Me.GBoxCond3)
        Me.TabPage1.Controls.Add(Me.GBoxCond2)
        Me.TabPage1.Controls.Add(Me.GBoxCond1)
        Me.TabPage1.Controls.Add(Me.BtnProcessa)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(564, 366)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Seleção"
        '
        'PnlCond2
        '
        Me.PnlCond2.Controls.Add(Me.RBtnNAO2)
        Me.PnlCond2.Controls.Add(Me.RBtnOU2)
        Me.PnlCond2.Controls.Add(Me.RBtnE2)
        Me.PnlCond2.Location = New System.Drawing.Point(8, 208)
        Me.PnlCond2.Name = "PnlCond2"
        Me.PnlCond2.Size = New System.Drawing.Size(272, 28)
        Me.PnlCond2.TabIndex = 25
        '
        'RBtnNAO2
        '
        Me.RBtnNAO2.Location = New System.Drawing.Point(112, 4)
        Me.RBtnNAO2.Name = "RBtnNAO2"
        Me.RBtnNAO2.Size = New System.Drawing.Size(156, 20)
        Me.RBtnNAO2.TabIndex = 27
        Me.RBtnNAO2.Text = "não utiliza condição 3"
        '
        'RBtnOU2
        '
        Me.RBtnOU2.Location = New System.Drawing.Point(60, 4)
        Me.RBtnOU2.Name = "RBtnOU2"
        Me.RBtnOU2.Size = New System.Drawing.Size(44, 20)
        Me.RBtnOU2.TabIndex = 26
        Me.RBtnOU2.Text = "ou"
        '
        'RBtnE2
        '
        Me.RBtnE2.Location = New System.Drawing.Point(4, 4)
        Me.RBtnE2.Name = "RBtnE2"
        Me.RBtnE2.Size = New System.Drawing.Size(44, 20)
        Me.RBtnE2.TabIndex = 24
        Me.RBtnE2.Text = "e"
        '
        'PnlCond1
        '
        Me.PnlCond1.Controls.Add(Me.RBtnNAO1)
        Me.PnlCond1.Controls.Add(Me.RBtnOU1)
        Me.PnlCond1.Controls.Add(Me.RBtnE1)
        Me.PnlCond1.Location = New System.Drawing.Point(8, 92)
        Me.PnlCond1.Name = "PnlCond1"
        Me.PnlCond1.Size = New System.Drawing.Size(272, 28)
        Me.PnlCond1.TabIndex = 24
        '
        'RBtnNAO1
        '
        Me.RBtnNAO1.Location = New System.Drawing.Point(112, 4)
        Me.RBtnNAO1.Name = "RBtnNAO1"
        Me.RBtnNAO1.Size = New System.Drawing.Size(156, 20)
        Me.RBtnNAO1.TabIndex = 27
        Me.RBtnNAO1.Text = "não utiliza condições 2 e 3"
        '
        'RBtnOU1
        '
        Me.RBtnOU1.Location = New System.Drawing.Point(60, 4)
        Me.RBtnOU1.Name = "RBtnOU1"
        Me.RBtnOU1.Size = New System.Drawing.Size(44, 20)
        Me.RBtnOU1.TabIndex = 26
        Me.RBtnOU1.Text = "ou"
        '
        'RBtnE1
        '
        Me.RBtnE1.Location = New System.Drawing.Point(4, 4)
        Me.RBtnE1.Name = "RBtnE1"
        Me.RBtnE1.Size = New System.Drawing.Size(44, 20)
        Me.RBtnE1.TabIndex = 24
        Me.RBtnE1.Text = "e"
        '
        'GBoxCond3
        '
        Me.GBoxCond3.Controls.Add(Me.CmbValor3b)
        Me.GBoxCond3.Controls.Add(Me.CmbValor3a)
        Me.GBoxCond3.Controls.Add(Me.CmbCrit3)
        Me.GBoxCond3.Controls.Add(Me.CmbAtrib3)
        Me.GBoxCond3.Controls.Add(Me.LblE3)
        Me.GBoxCond3.Controls.Add(Me.LblValor3)
        Me.GBoxCond3.Controls.Add(Me.LblCrit3)
        Me.GBoxCond3.Controls.Add(Me.LblAtrib3)
        Me.GBoxCond3.Location = New System.Drawing.Point(8, 236)
        Me.GBoxCond3.Name = "GBoxCond3"
        Me.GBoxCond3.Size = New System.Drawing.Size(548, 88)
        Me.GBoxCond3.TabIndex = 23
        Me.GBoxCond3.TabStop = False
        Me.GBoxCond3.Text = "Condição 3"
        '
        'CmbValor3b
        '
        Me.CmbValor3b.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor3b.Location = New System.Drawing.Point(368, 56)
        Me.CmbValor3b.Name = "CmbValor3b"
        Me.CmbValor3b.Size = New System.Drawing.Size(172, 21)
        Me.CmbValor3b.TabIndex = 3
        '
        'CmbValor3a
        '
        Me.CmbValor3a.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor3a.Location = New System.Drawing.Point(368, 32)
        Me.CmbValor3a.Name = "CmbValor3a"
        Me.CmbValor3a.Size = New System.Drawing.Size(172, 21)
        Me.CmbValor3a.TabIndex = 2
        '
        'CmbCrit3
        '
        Me.CmbCrit3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCrit3.Location = New System.Drawing.Point(188, 32)
        Me.CmbCrit3.Name = "CmbCrit3"
        Me.CmbCrit3.Size = New System.Drawing.Size(172, 21)
        Me.CmbCrit3.TabIndex = 1
        '
        'CmbAtrib3
        '
        Me.CmbAtrib3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAtrib3.Location = New System.Drawing.Point(8, 32)
        Me.CmbAtrib3.Name = "CmbAtrib3"
        Me.CmbAtrib3.Size = New System.Drawing.Size(172, 21)
        Me.CmbAtrib3.TabIndex = 0
        '
        'LblE3
        '
        Me.LblE3.AutoSize = True
        Me.LblE3.Location = New System.Drawing.Point(352, 60)
        Me.LblE3.Name = "LblE3"
        Me.LblE3.Size = New System.Drawing.Size(13, 13)
        Me.LblE3.TabIndex = 7
        Me.LblE3.Text = "e"
        '
        'LblValor3
        '
        Me.LblValor3.AutoSize = True
        Me.LblValor3.Location = New System.Drawing.Point(368, 16)
        Me.LblValor3.Name = "LblValor3"
        Me.LblValor3.Size = New System.Drawing.Size(34, 13)
        Me.LblValor3.TabIndex = 6
        Me.LblValor3.Text = "Valor:"
        '
        'LblCrit3
        '
        Me.LblCrit3.AutoSize = True
        Me.LblCrit3.Location = New System.Drawing.Point(188, 16)
        Me.LblCrit3.Name = "LblCrit3"
        Me.LblCrit3.Size = New System.Drawing.Size(42, 13)
        Me.LblCrit3.TabIndex = 5
        Me.LblCrit3.Text = "Critério:"
        '
        'LblAtrib3
        '
        Me.LblAtrib3.AutoSize = True
        Me.LblAtrib3.Location = New System.Drawing.Point(8, 16)
        Me.LblAtrib3.Name = "LblAtrib3"
        Me.LblAtrib3.Size = New System.Drawing.Size(46, 13)
        Me.LblAtrib3.TabIndex = 4
        Me.LblAtrib3.Text = "Atributo:"
        '
        'GBoxCond2
        '
        Me.GBoxCond2.Controls.Add(Me.CmbValor2b)
        Me.GBoxCond2.Controls.Add(Me.CmbValor2a)
        Me.GBoxCond2.Controls.Add(Me.CmbCrit2)
        Me.GBoxCond2.Controls.Add(Me.CmbAtrib2)
        Me.GBoxCond2.Controls.Add(Me.LblE2)
        Me.GBoxCond2.Controls.Add(Me.LblValor2)
        Me.GBoxCond2.Controls.Add(Me.LblCrit2)
        Me.GBoxCond2.Controls.Add(Me.LblAtrib2)
        Me.GBoxCond2.Location = New System.Drawing.Point(8, 120)
        Me.GBoxCond2.Name = "GBoxCond2"
        Me.GBoxCond2.Size = New System.Drawing.Size(548, 88)
        Me.GBoxCond2.TabIndex = 22
        Me.GBoxCond2.TabStop = False
        Me.GBoxCond2.Text = "Condição 2"
        '
        'CmbValor2b
        '
        Me.CmbValor2b.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor2b.Location = New System.Drawing.Point(368, 56)
        Me.CmbValor2b.Name = "CmbValor2b"
        Me.CmbValor2b.Size = New System.Drawing.Size(172, 21)
        Me.CmbValor2b.TabIndex = 3
        '
        'CmbValor2a
        '
        Me.CmbValor2a.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor2a.Location = New System.Drawing.Point(368, 32)
        Me.CmbValor2a.Name = "CmbValor2a"
        Me.CmbValor2a.Size = New System.Drawing.Size(172, 21)
        Me.CmbValor2a.TabIndex = 2
        '
        'CmbCrit2
        '
        Me.CmbCrit2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCrit2.Location = New System.Drawing.Point(188, 32)
        Me.CmbCrit2.Name = "CmbCrit2"
        Me.CmbCrit2.Size = New System.Drawing.Size(172, 21)
        Me.CmbCrit2.TabIndex = 1
        '
        'CmbAtrib2
        '
        Me.CmbAtrib2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAtrib2.Location = New System.Drawing.Point(8, 32)
        Me.CmbAtrib2.Name = "CmbAtrib2"
        Me.CmbAtrib2.Size = New System.Drawing.Size(172, 21)
        Me.CmbAtrib2.TabIndex = 0
        '
        'LblE2
        '
        Me.LblE2.AutoSize = True
        Me.LblE2.Location = New System.Drawing.Point(352, 60)
        Me.LblE2.Name = "LblE2"
        Me.LblE2.Size = New System.Drawing.Size(13, 13)
        Me.LblE2.TabIndex = 7
        Me.LblE2.Text = "e"
        '
        'LblValor2
        '
        Me.LblValor2.AutoSize = True
        Me.LblValor2.Location = New System.Drawing.Point(368, 16)
        Me.LblValor2.Name = "LblValor2"
        Me.LblValor2.Size = New System.Drawing.Size(34, 13)
        Me.LblValor2.TabIndex = 6
        Me.LblValor2.Text = "Valor:"
        '
        'LblCrit2
        '
        Me.LblCrit2.AutoSize = True
        Me.LblCrit2.Location = New System.Drawing.Point(188, 16)
        Me.LblCrit2.Name = "LblCrit2"
        Me.LblCrit2.Size = New System.Drawing.Size(42, 13)
        Me.LblCrit2.TabIndex = 5
        Me.LblCrit2.Text = "Critério:"
        '
        'LblAtrib2
        '
        Me.LblAtrib2.AutoSize = True
        Me.LblAtrib2.Location = New System.Drawing.Point(8, 16)
        Me.LblAtrib2.Name = "LblAtrib2"
        Me.LblAtrib2.Size = New System.Drawing.Size(46, 13)
        Me.LblAtrib2.TabIndex = 4
        Me.LblAtrib2.Text = "Atributo:"
        '
        'GBoxCond1
        '
        Me.GBoxCond1.Controls.Add(Me.CmbValor1b)
        Me.GBoxCond1.Controls.Add(Me.CmbValor1a)
        Me.GBoxCond1.Controls.Add(Me.CmbCrit1)
        Me.GBoxCond1.Controls.Add(Me.CmbAtrib1)
        Me.GBoxCond1.Controls.Add(Me.LblE1)
        Me.GBoxCond1.Controls.Add(Me.LblValor1)
        Me.GBoxCond1.Controls.Add(Me.LblCrit1)
        Me.GBoxCond1.Controls.Add(Me.LblAtrib1)
        Me.GBoxCond1.Location = New System.Drawing.Point(8, 4)
        Me.GBoxCond1.Name = "GBoxCond1"
        Me.GBoxCond1.Size = New System.Drawing.Size(548, 88)
        Me.GBoxCond1.TabIndex = 16
        Me.GBoxCond1.TabStop = False
        Me.GBoxCond1.Text = "Condição 1"
        '
        'CmbValor1b
        '
        Me.CmbValor1b.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor1b.Location = New System.Drawing.Point(368, 56)
        Me.CmbValor1b.Name = "CmbValor1b"
        Me.CmbValor1b.Size = New System.Drawing.Size(172, 21)
        Me.CmbValor1b.TabIndex = 3
        '
        'CmbValor1a
        '
        Me.CmbValor1a.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor1a.Location = New System.Drawing.Point(368, 32)
        Me.CmbValor1a.Name = "CmbValor1a"
        Me.CmbValor1a.Size = New System.Drawing.Size(172, 21)
        Me.CmbValor1a.TabIndex = 2
        '
        'CmbCrit1
        '
        Me.CmbCrit1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCrit1.Location = New System.Drawing.Point(188, 32)
        Me.CmbCrit1.Name = "CmbCrit1"
        Me.CmbCrit1.Size = New System.Drawing.Size(172, 21)
        Me.CmbCrit1.TabIndex = 1
        '
        'CmbAtrib1
        '
        Me.CmbAtrib1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAtrib1.Location = New System.Drawing.Point(8, 32)
        Me.CmbAtrib1.Name = "CmbAtrib1"
        Me.CmbAtrib1.Size = New System.Drawing.Size(172, 21)
        Me.CmbAtrib1.TabIndex = 0
        '
        'LblE1
        '
        Me.LblE1.AutoSize = True
        Me.LblE1.Location = New System.Drawing.Point(352, 60)
        Me.LblE1.Name = "LblE1"
        Me.LblE1.Size = New System.Drawing.Size(13, 13)
        Me.LblE1.TabIndex = 7
        Me.LblE1.Text = "e"
        '
        'LblValor1
        '
        Me.LblValor1.AutoSize = True
        Me.LblValor1.Location = New System.Drawing.Point(368, 16)
        Me.LblValor1.Name = "LblValor1"
        Me.LblValor1.Size = New System.Drawing.Size(34, 13)
        Me.LblValor1.TabIndex = 6
        Me.LblValor1.Text = "Valor:"
        '
        'LblCrit1
        '
        Me.LblCrit1.AutoSize = True
        Me.LblCrit1.Location = New System.Drawing.Point(188, 16)
        Me.LblCrit1.Name = "LblCrit1"
        Me.LblCrit1.Size = New System.Drawing.Size(42, 13)
        Me.LblCrit1.TabIndex = 5
        Me.LblCrit1.Text = "Critério:"
        '
        'LblAtrib1
        '
        Me.LblAtrib1.AutoSize = True
        Me.LblAtrib1.Location = New System.Drawing.Point(8, 16)
        Me.LblAtrib1.Name = "LblAtrib1"
        Me.LblAtrib1.Size = New System.Drawing.Size(46, 13)
        Me.LblAtrib1.TabIndex = 4
        Me.LblAtrib1.Text = "Atributo:"
        '
        'BtnProcessa
        '
        Me.BtnProcessa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnProcessa.Location = New System.Drawing.Point(476, 332)
        Me.BtnProcessa.Name = "BtnProcessa"
        Me.BtnProcessa.Size = New System.Drawing.Size(80, 24)
        Me.BtnProcessa.TabIndex = 2
        Me.BtnProcessa.Text = "Processa"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnLoca)
        Me.TabPage2.Controls.Add(Me.BtnZoomIn)
        Me.TabPage2.Controls.Add(Me.BtnZoomOut)
        Me.TabPage2.Controls.Add(Me.BtnGrava)
        Me.TabPage2.Controls.Add(Me.FpSpreadGrupos)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(564, 366)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Grupos"
        '
        'BtnLoca
        '
        Me.BtnLoca.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnLoca.Location = New System.Drawing.Point(368, 336)
        Me.BtnLoca.Name = "BtnLoca"
        Me.BtnLoca.Size = New System.Drawing.Size(80, 24)
        Me.BtnLoca.TabIndex = 3
        Me.BtnLoca.Text = "Localiza"
        '
        'BtnZoomIn
        '
        Me.BtnZoomIn.Image = CType(resources.GetObject("BtnZoomIn.Image"), System.Drawing.Image)
        Me.BtnZoomIn.Location = New System.Drawing.Point(56, 328)
        Me.BtnZoomIn.Name = "BtnZoomIn"
        Me.BtnZoomIn.Size = New System.Drawing.Size(36, 32)
        Me.BtnZoomIn.TabIndex = 2
        Me.BtnZoomIn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnZoomOut
        '
        Me.BtnZoomOut.Image = CType(resources.GetObject("BtnZoomOut.Image"), System.Drawing.Image)
        Me.BtnZoomOut.Location = New System.Drawing.Point(8, 328)
        Me.BtnZoomOut.Name = "BtnZoomOut"
        Me.BtnZoomOut.Size = New System.Drawing.Size(40, 32)
        Me.BtnZoomOut.TabIndex = 1
        Me.BtnZoomOut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnGrava
        '
        Me.BtnGrava.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnGrava.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnGrava.Location = New System.Drawing.Point(456, 336)
        Me.BtnGrava.Name = "BtnGrava"
        Me.BtnGrava.Size = New System.Drawing.Size(100, 24)
        Me.BtnGrava.TabIndex = 4
        Me.BtnGrava.Text = "Grava no Banco"
        '
        'FpSpreadGrupos
        '
        Me.FpSpreadGrupos.About = "2.5.2008.2005"
        Me.FpSpreadGrupos.AccessibleDescription = ""
        Me.FpSpreadGrupos.EditModeReplace = True
        Me.FpSpreadGrupos.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadGrupos.Name = "FpSpreadGrupos"
        Me.FpSpreadGrupos.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadGrupos_Sheet1})
        Me.FpSpreadGrupos.Size = New System.Drawing.Size(548, 312)
        Me.FpSpreadGrupos.TabIndex = 0
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadGrupos.TextTipAppearance = TipAppearance1
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(224, 408)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(352, 16)
        Me.PBar.TabIndex = 17
        Me.PBar.Visible = False
        '
        'LblAguarde
        '
        Me.LblAguarde.AutoSize = True
        Me.LblAguarde.Location = New System.Drawing.Point(4, 408)
        Me.LblAguarde.Name = "LblAguarde"
        Me.LblAguarde.Size = New System.Drawing.Size(16, 13)
        Me.LblAguarde.TabIndex = 16
        Me.LblAguarde.Tag = ""
        Me.LblAguarde.Text = "..."
        Me.LblAguarde.Visible = False
        '
        'frmGrupos
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 430)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.LblAguarde)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(200, 100)
        Me.Name = "BaseGis_FrGrupos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Grupos de Usuários"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.PnlCond2.ResumeLayout(False)
        Me.PnlCond1.ResumeLayout(False)
        Me.GBoxCond3.ResumeLayout(False)
        Me.GBoxCond3.PerformLayout()
        Me.GBoxCond2.ResumeLayout(False)
        Me.GBoxCond2.PerformLayout()
        Me.GBoxCond1.ResumeLayout(False)
        Me.GBoxCond1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.FpSpreadGrupos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadGrupos_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
