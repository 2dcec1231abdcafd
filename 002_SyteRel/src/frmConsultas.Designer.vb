<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsultas
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsultas))
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.RBotOu2 = New System.Windows.Forms.RadioButton
        Me.RBotE2 = New System.Windows.Forms.RadioButton
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.RBotOu1 = New System.Windows.Forms.RadioButton
        Me.RBotE1 = New System.Windows.Forms.RadioButton
        Me.LblCond3 = New System.Windows.Forms.Label
        Me.LblCond2 = New System.Windows.Forms.Label
        Me.GrpBox3 = New System.Windows.Forms.GroupBox
        Me.BotFecha3 = New System.Windows.Forms.PictureBox
        Me.ComboV3b = New System.Windows.Forms.ComboBox
        Me.ComboV3a = New System.Windows.Forms.ComboBox
        Me.LblE3 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboCriterio3 = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ComboField3 = New System.Windows.Forms.ComboBox
        Me.GrpBox2 = New System.Windows.Forms.GroupBox
        Me.BotFecha2 = New System.Windows.Forms.PictureBox
        Me.ComboV2b = New System.Windows.Forms.ComboBox
        Me.ComboV2a = New System.Windows.Forms.ComboBox
        Me.LblE2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboCriterio2 = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.ComboField2 = New System.Windows.Forms.ComboBox
        Me.GrpBox1 = New System.Windows.Forms.GroupBox
        Me.ComboV1b = New System.Windows.Forms.ComboBox
        Me.ComboV1a = New System.Windows.Forms.ComboBox
        Me.LblE1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboCriterio1 = New System.Windows.Forms.ComboBox
        Me.LblField = New System.Windows.Forms.Label
        Me.ComboField1 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboFei = New System.Windows.Forms.ComboBox
        Me.LblCond1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Planilha = New FarPoint.Win.Spread.FpSpread
        Me.Planilha_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.BotZoomIn = New System.Windows.Forms.Button
        Me.BotZoomOut = New System.Windows.Forms.Button
        Me.Bot_Processa = New System.Windows.Forms.Button
        Me.LblAguarde = New System.Windows.Forms.Label
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.BotLoca = New System.Windows.Forms.Button
        Me.DataSet1 = New System.Data.DataSet
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GrpBox3.SuspendLayout()
        CType(Me.BotFecha3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpBox2.SuspendLayout()
        CType(Me.BotFecha2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.Planilha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Planilha_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(584, 106)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.LblCond3)
        Me.TabPage1.Controls.Add(Me.LblCond2)
        Me.TabPage1.Controls.Add(Me.GrpBox3)
        Me.TabPage1.Controls.Add(Me.GrpBox2)
        Me.TabPage1.Controls.Add(Me.GrpBox1)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ComboFei)
        Me.TabPage1.Controls.Add(Me.LblCond1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(576, 80)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Seleção"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RBotOu2)
        Me.GroupBox6.Controls.Add(Me.RBotE2)
        Me.GroupBox6.Location = New System.Drawing.Point(416, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(48, 48)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        '
        'RBotOu2
        '
        Me.RBotOu2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotOu2.ForeColor = System.Drawing.Color.Navy
        Me.RBotOu2.Location = New System.Drawing.Point(4, 28)
        Me.RBotOu2.Name = "RBotOu2"
        Me.RBotOu2.Size = New System.Drawing.Size(40, 16)
        Me.RBotOu2.TabIndex = 1
        Me.RBotOu2.Text = "ou"
        Me.RBotOu2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RBotE2
        '
        Me.RBotE2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotE2.ForeColor = System.Drawing.Color.Navy
        Me.RBotE2.Location = New System.Drawing.Point(4, 8)
        Me.RBotE2.Name = "RBotE2"
        Me.RBotE2.Size = New System.Drawing.Size(32, 20)
        Me.RBotE2.TabIndex = 0
        Me.RBotE2.Text = "e"
        Me.RBotE2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RBotOu1)
        Me.GroupBox5.Controls.Add(Me.RBotE1)
        Me.GroupBox5.Location = New System.Drawing.Point(288, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(48, 48)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        '
        'RBotOu1
        '
        Me.RBotOu1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotOu1.ForeColor = System.Drawing.Color.Navy
        Me.RBotOu1.Location = New System.Drawing.Point(4, 28)
        Me.RBotOu1.Name = "RBotOu1"
        Me.RBotOu1.Size = New System.Drawing.Size(40, 16)
        Me.RBotOu1.TabIndex = 1
        Me.RBotOu1.Text = "ou"
        Me.RBotOu1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RBotE1
        '
        Me.RBotE1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotE1.ForeColor = System.Drawing.Color.Navy
        Me.RBotE1.Location = New System.Drawing.Point(4, 8)
        Me.RBotE1.Name = "RBotE1"
        Me.RBotE1.Size = New System.Drawing.Size(32, 20)
        Me.RBotE1.TabIndex = 0
        Me.RBotE1.Text = "e"
        Me.RBotE1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LblCond3
        '
        Me.LblCond3.AutoSize = True
        Me.LblCond3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCond3.ForeColor = System.Drawing.Color.Silver
        Me.LblCond3.Location = New System.Drawing.Point(472, 32)
        Me.LblCond3.Name = "LblCond3"
        Me.LblCond3.Size = New System.Drawing.Size(71, 13)
        Me.LblCond3.TabIndex = 7
        Me.LblCond3.Text = "Condição 3"
        '
        'LblCond2
        '
        Me.LblCond2.AutoSize = True
        Me.LblCond2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCond2.ForeColor = System.Drawing.Color.Silver
        Me.LblCond2.Location = New System.Drawing.Point(340, 32)
        Me.LblCond2.Name = "LblCond2"
        Me.LblCond2.Size = New System.Drawing.Size(71, 13)
        Me.LblCond2.TabIndex = 6
        Me.LblCond2.Text = "Condição 2"
        '
        'GrpBox3
        '
        Me.GrpBox3.Controls.Add(Me.BotFecha3)
        Me.GrpBox3.Controls.Add(Me.ComboV3b)
        Me.GrpBox3.Controls.Add(Me.ComboV3a)
        Me.GrpBox3.Controls.Add(Me.LblE3)
        Me.GrpBox3.Controls.Add(Me.Label10)
        Me.GrpBox3.Controls.Add(Me.Label11)
        Me.GrpBox3.Controls.Add(Me.ComboCriterio3)
        Me.GrpBox3.Controls.Add(Me.Label12)
        Me.GrpBox3.Controls.Add(Me.ComboField3)
        Me.GrpBox3.Location = New System.Drawing.Point(8, 240)
        Me.GrpBox3.Name = "GrpBox3"
        Me.GrpBox3.Size = New System.Drawing.Size(556, 84)
        Me.GrpBox3.TabIndex = 9
        Me.GrpBox3.TabStop = False
        Me.GrpBox3.Text = "Condição 3"
        Me.GrpBox3.Visible = False
        '
        'BotFecha3
        '
        Me.BotFecha3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotFecha3.Image = CType(resources.GetObject("BotFecha3.Image"), System.Drawing.Image)
        Me.BotFecha3.Location = New System.Drawing.Point(536, 12)
        Me.BotFecha3.Name = "BotFecha3"
        Me.BotFecha3.Size = New System.Drawing.Size(13, 13)
        Me.BotFecha3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.BotFecha3.TabIndex = 21
        Me.BotFecha3.TabStop = False
        '
        'ComboV3b
        '
        Me.ComboV3b.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboV3b.Location = New System.Drawing.Point(432, 44)
        Me.ComboV3b.Name = "ComboV3b"
        Me.ComboV3b.Size = New System.Drawing.Size(112, 21)
        Me.ComboV3b.TabIndex = 3
        Me.ComboV3b.Visible = False
        '
        'ComboV3a
        '
        Me.ComboV3a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboV3a.Location = New System.Drawing.Point(292, 44)
        Me.ComboV3a.Name = "ComboV3a"
        Me.ComboV3a.Size = New System.Drawing.Size(112, 21)
        Me.ComboV3a.TabIndex = 2
        '
        'LblE3
        '
        Me.LblE3.AutoSize = True
        Me.LblE3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblE3.Location = New System.Drawing.Point(412, 44)
        Me.LblE3.Name = "LblE3"
        Me.LblE3.Size = New System.Drawing.Size(13, 13)
        Me.LblE3.TabIndex = 7
        Me.LblE3.Text = "e"
        Me.LblE3.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(296, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(138, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "3-Escolha/forneça um valor"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(172, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(105, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "2-Escolha um critério"
        '
        'ComboCriterio3
        '
        Me.ComboCriterio3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCriterio3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboCriterio3.Location = New System.Drawing.Point(172, 44)
        Me.ComboCriterio3.Name = "ComboCriterio3"
        Me.ComboCriterio3.Size = New System.Drawing.Size(112, 21)
        Me.ComboCriterio3.TabIndex = 1
        Me.ComboCriterio3.Tag = "Fixo"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(109, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "1-Escolha um atributo"
        '
        'ComboField3
        '
        Me.ComboField3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboField3.Location = New System.Drawing.Point(12, 44)
        Me.ComboField3.Name = "ComboField3"
        Me.ComboField3.Size = New System.Drawing.Size(152, 21)
        Me.ComboField3.TabIndex = 0
        '
        'GrpBox2
        '
        Me.GrpBox2.Controls.Add(Me.BotFecha2)
        Me.GrpBox2.Controls.Add(Me.ComboV2b)
        Me.GrpBox2.Controls.Add(Me.ComboV2a)
        Me.GrpBox2.Controls.Add(Me.LblE2)
        Me.GrpBox2.Controls.Add(Me.Label6)
        Me.GrpBox2.Controls.Add(Me.Label7)
        Me.GrpBox2.Controls.Add(Me.ComboCriterio2)
        Me.GrpBox2.Controls.Add(Me.Label8)
        Me.GrpBox2.Controls.Add(Me.ComboField2)
        Me.GrpBox2.Location = New System.Drawing.Point(8, 152)
        Me.GrpBox2.Name = "GrpBox2"
        Me.GrpBox2.Size = New System.Drawing.Size(556, 84)
        Me.GrpBox2.TabIndex = 8
        Me.GrpBox2.TabStop = False
        Me.GrpBox2.Text = "Condição 2"
        Me.GrpBox2.Visible = False
        '
        'BotFecha2
        '
        Me.BotFecha2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotFecha2.Image = CType(resources.GetObject("BotFecha2.Image"), System.Drawing.Image)
        Me.BotFecha2.Location = New System.Drawing.Point(536, 12)
        Me.BotFecha2.Name = "BotFecha2"
        Me.BotFecha2.Size = New System.Drawing.Size(13, 13)
        Me.BotFecha2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.BotFecha2.TabIndex = 20
        Me.BotFecha2.TabStop = False
        '
        'ComboV2b
        '
        Me.ComboV2b.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboV2b.Location = New System.Drawing.Point(432, 44)
        Me.ComboV2b.Name = "ComboV2b"
        Me.ComboV2b.Size = New System.Drawing.Size(112, 21)
        Me.ComboV2b.TabIndex = 3
        Me.ComboV2b.Visible = False
        '
        'ComboV2a
        '
        Me.ComboV2a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboV2a.Location = New System.Drawing.Point(292, 44)
        Me.ComboV2a.Name = "ComboV2a"
        Me.ComboV2a.Size = New System.Drawing.Size(112, 21)
        Me.ComboV2a.TabIndex = 2
        '
        'LblE2
        '
        Me.LblE2.AutoSize = True
        Me.LblE2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblE2.Location = New System.Drawing.Point(412, 44)
        Me.LblE2.Name = "LblE2"
        Me.LblE2.Size = New System.Drawing.Size(13, 13)
        Me.LblE2.TabIndex = 7
        Me.LblE2.Text = "e"
        Me.LblE2.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(296, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(138, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "3-Escolha/forneça um valor"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(172, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "2-Escolha um critério"
        '
        'ComboCriterio2
        '
        Me.ComboCriterio2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCriterio2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboCriterio2.Location = New System.Drawing.Point(172, 44)
        Me.ComboCriterio2.Name = "ComboCriterio2"
        Me.ComboCriterio2.Size = New System.Drawing.Size(112, 21)
        Me.ComboCriterio2.TabIndex = 1
        Me.ComboCriterio2.Tag = "Fixo"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "1-Escolha um atributo"
        '
        'ComboField2
        '
        Me.ComboField2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboField2.Location = New System.Drawing.Point(12, 44)
        Me.ComboField2.Name = "ComboField2"
        Me.ComboField2.Size = New System.Drawing.Size(152, 21)
        Me.ComboField2.TabIndex = 0
        '
        'GrpBox1
        '
        Me.GrpBox1.Controls.Add(Me.ComboV1b)
        Me.GrpBox1.Controls.Add(Me.ComboV1a)
        Me.GrpBox1.Controls.Add(Me.LblE1)
        Me.GrpBox1.Controls.Add(Me.Label3)
        Me.GrpBox1.Controls.Add(Me.Label2)
        Me.GrpBox1.Controls.Add(Me.ComboCriterio1)
        Me.GrpBox1.Controls.Add(Me.LblField)
        Me.GrpBox1.Controls.Add(Me.ComboField1)
        Me.GrpBox1.Location = New System.Drawing.Point(8, 64)
        Me.GrpBox1.Name = "GrpBox1"
        Me.GrpBox1.Size = New System.Drawing.Size(556, 84)
        Me.GrpBox1.TabIndex = 3
        Me.GrpBox1.TabStop = False
        Me.GrpBox1.Text = "Condição 1"
        '
        'ComboV1b
        '
        Me.ComboV1b.DropDownWidth = 300
        Me.ComboV1b.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboV1b.Location = New System.Drawing.Point(432, 44)
        Me.ComboV1b.Name = "ComboV1b"
        Me.ComboV1b.Size = New System.Drawing.Size(112, 21)
        Me.ComboV1b.TabIndex = 3
        Me.ComboV1b.Visible = False
        '
        'ComboV1a
        '
        Me.ComboV1a.DropDownWidth = 300
        Me.ComboV1a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboV1a.Location = New System.Drawing.Point(292, 44)
        Me.ComboV1a.Name = "ComboV1a"
        Me.ComboV1a.Size = New System.Drawing.Size(112, 21)
        Me.ComboV1a.TabIndex = 2
        '
        'LblE1
        '
        Me.LblE1.AutoSize = True
        Me.LblE1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblE1.Location = New System.Drawing.Point(412, 44)
        Me.LblE1.Name = "LblE1"
        Me.LblE1.Size = New System.Drawing.Size(13, 13)
        Me.LblE1.TabIndex = 7
        Me.LblE1.Text = "e"
        Me.LblE1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(296, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(138, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "3-Escolha/forneça um valor"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(172, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "2-Escolha um critério"
        '
        'ComboCriterio1
        '
        Me.ComboCriterio1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCriterio1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboCriterio1.Location = New System.Drawing.Point(172, 44)
        Me.ComboCriterio1.Name = "ComboCriterio1"
        Me.ComboCriterio1.Size = New System.Drawing.Size(112, 21)
        Me.ComboCriterio1.TabIndex = 1
        Me.ComboCriterio1.Tag = "Fixo"
        '
        'LblField
        '
        Me.LblField.AutoSize = True
        Me.LblField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblField.Location = New System.Drawing.Point(12, 24)
        Me.LblField.Name = "LblField"
        Me.LblField.Size = New System.Drawing.Size(109, 13)
        Me.LblField.TabIndex = 4
        Me.LblField.Text = "1-Escolha um atributo"
        '
        'ComboField1
        '
        Me.ComboField1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboField1.Location = New System.Drawing.Point(12, 44)
        Me.ComboField1.Name = "ComboField1"
        Me.ComboField1.Size = New System.Drawing.Size(152, 21)
        Me.ComboField1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Escolha um layer"
        '
        'ComboFei
        '
        Me.ComboFei.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFei.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboFei.Location = New System.Drawing.Point(12, 28)
        Me.ComboFei.Name = "ComboFei"
        Me.ComboFei.Size = New System.Drawing.Size(192, 21)
        Me.ComboFei.TabIndex = 0
        Me.ComboFei.Tag = "Fixo"
        '
        'LblCond1
        '
        Me.LblCond1.AutoSize = True
        Me.LblCond1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCond1.Location = New System.Drawing.Point(220, 32)
        Me.LblCond1.Name = "LblCond1"
        Me.LblCond1.Size = New System.Drawing.Size(71, 13)
        Me.LblCond1.TabIndex = 5
        Me.LblCond1.Text = "Condição 1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Planilha)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(576, 80)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Planilha"
        '
        'Planilha
        '
        Me.Planilha.About = "2.5.2008.2005"
        Me.Planilha.AccessibleDescription = ""
        Me.Planilha.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Planilha.Location = New System.Drawing.Point(0, 0)
        Me.Planilha.Name = "Planilha"
        Me.Planilha.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Planilha_Sheet1})
        Me.Planilha.Size = New System.Drawing.Size(576, 80)
        Me.Planilha.TabIndex = 1
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Planilha.TextTipAppearance = TipAppearance1
        '
        'BotZoomIn
        '
        Me.BotZoomIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotZoomIn.Image = CType(resources.GetObject("BotZoomIn.Image"), System.Drawing.Image)
        Me.BotZoomIn.Location = New System.Drawing.Point(384, 124)
        Me.BotZoomIn.Name = "BotZoomIn"
        Me.BotZoomIn.Size = New System.Drawing.Size(36, 32)
        Me.BotZoomIn.TabIndex = 2
        Me.BotZoomIn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BotZoomOut
        '
        Me.BotZoomOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotZoomOut.Image = CType(resources.GetObject("BotZoomOut.Image"), System.Drawing.Image)
        Me.BotZoomOut.Location = New System.Drawing.Point(336, 124)
        Me.BotZoomOut.Name = "BotZoomOut"
        Me.BotZoomOut.Size = New System.Drawing.Size(40, 32)
        Me.BotZoomOut.TabIndex = 1
        Me.BotZoomOut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Bot_Processa
        '
        Me.Bot_Processa.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bot_Processa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Bot_Processa.Location = New System.Drawing.Point(516, 132)
        Me.Bot_Processa.Name = "Bot_Processa"
        Me.Bot_Processa.Size = New System.Drawing.Size(80, 24)
        Me.Bot_Processa.TabIndex = 5
        Me.Bot_Processa.Text = "Processa"
        '
        'LblAguarde
        '
        Me.LblAguarde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblAguarde.AutoSize = True
        Me.LblAguarde.Location = New System.Drawing.Point(16, 122)
        Me.LblAguarde.Name = "LblAguarde"
        Me.LblAguarde.Size = New System.Drawing.Size(16, 13)
        Me.LblAguarde.TabIndex = 12
        Me.LblAguarde.Tag = ""
        Me.LblAguarde.Text = "..."
        Me.LblAguarde.Visible = False
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(16, 142)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(312, 14)
        Me.PBar.TabIndex = 13
        Me.PBar.Visible = False
        '
        'BotLoca
        '
        Me.BotLoca.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotLoca.Enabled = False
        Me.BotLoca.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BotLoca.Location = New System.Drawing.Point(428, 132)
        Me.BotLoca.Name = "BotLoca"
        Me.BotLoca.Size = New System.Drawing.Size(80, 24)
        Me.BotLoca.TabIndex = 14
        Me.BotLoca.Text = "Localiza"
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "NewDataSet"
        Me.DataSet1.Locale = New System.Globalization.CultureInfo("en-US")
        '
        'frmConsultas
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(612, 164)
        Me.Controls.Add(Me.BotLoca)
        Me.Controls.Add(Me.LblAguarde)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.Bot_Processa)
        Me.Controls.Add(Me.BotZoomIn)
        Me.Controls.Add(Me.BotZoomOut)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "BaseGis_FrConsultas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Seleção por Atributos"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GrpBox3.ResumeLayout(False)
        Me.GrpBox3.PerformLayout()
        CType(Me.BotFecha3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpBox2.ResumeLayout(False)
        Me.GrpBox2.PerformLayout()
        CType(Me.BotFecha2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpBox1.ResumeLayout(False)
        Me.GrpBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.Planilha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Planilha_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Planilha As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Planilha_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RBotOu2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBotE2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents RBotOu1 As System.Windows.Forms.RadioButton
    Friend WithEvents RBotE1 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboV3b As System.Windows.Forms.ComboBox
    Friend WithEvents ComboV3a As System.Windows.Forms.ComboBox
    Friend WithEvents LblE3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboV2b As System.Windows.Forms.ComboBox
    Friend WithEvents ComboV2a As System.Windows.Forms.ComboBox
    Friend WithEvents LblE2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboV1b As System.Windows.Forms.ComboBox
    Friend WithEvents ComboV1a As System.Windows.Forms.ComboBox
    Friend WithEvents LblE1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblField As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboFei As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCriterio3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboField3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCriterio2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboField2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCriterio1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboField1 As System.Windows.Forms.ComboBox
    Friend WithEvents BotZoomIn As System.Windows.Forms.Button
    Friend WithEvents BotZoomOut As System.Windows.Forms.Button
    Friend WithEvents GrpBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BotFecha2 As System.Windows.Forms.PictureBox
    Friend WithEvents BotFecha3 As System.Windows.Forms.PictureBox
    Friend WithEvents LblCond3 As System.Windows.Forms.Label
    Friend WithEvents LblCond2 As System.Windows.Forms.Label
    Friend WithEvents LblCond1 As System.Windows.Forms.Label
    Friend WithEvents Bot_Processa As System.Windows.Forms.Button
    Friend WithEvents LblAguarde As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BotLoca As System.Windows.Forms.Button
    Friend WithEvents DataSet1 As System.Data.DataSet
End Class
