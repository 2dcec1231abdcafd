<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResul
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance2 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance3 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance4 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance5 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance6 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance7 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance8 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance9 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResul))
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.TabControl1Q = New System.Windows.Forms.TabControl()
        Me.TabPageRes = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulResQ = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulResQ_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabPageDem = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulDemQ = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulDemQ_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabPagePas = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulPasQ = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulPasQ_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabPageLnk = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulLnkQ = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulLnkQ_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.tabResAloca = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.RBtnDemSem = New System.Windows.Forms.RadioButton()
        Me.RBtnDemCom = New System.Windows.Forms.RadioButton()
        Me.RBtnDemAll = New System.Windows.Forms.RadioButton()
        Me.FpSpreadResulDem = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulDem_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.RBtnLnkCom = New System.Windows.Forms.RadioButton()
        Me.RBtnLnkAll = New System.Windows.Forms.RadioButton()
        Me.FpSpreadResulLnk = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulLnk_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.RBtnLnkSem = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulRes = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulRes_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulPas = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulPas_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tabResumo = New System.Windows.Forms.TabPage()
        Me.FpSpreadResulResum = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpreadResulResum_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabControl1Q.SuspendLayout()
        Me.TabPageRes.SuspendLayout()
        CType(Me.FpSpreadResulResQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulResQ_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDem.SuspendLayout()
        CType(Me.FpSpreadResulDemQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulDemQ_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPagePas.SuspendLayout()
        CType(Me.FpSpreadResulPasQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulPasQ_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageLnk.SuspendLayout()
        CType(Me.FpSpreadResulLnkQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulLnkQ_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.tabResAloca.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.FpSpreadResulDem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulDem_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.FpSpreadResulLnk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulLnk_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.FpSpreadResulRes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulRes_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.FpSpreadResulPas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulPas_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabResumo.SuspendLayout()
        CType(Me.FpSpreadResulResum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulResum_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(584, 369)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.Text = "Ok"
        '
        'TabControl1Q
        '
        Me.TabControl1Q.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1Q.Controls.Add(Me.TabPageRes)
        Me.TabControl1Q.Controls.Add(Me.TabPageDem)
        Me.TabControl1Q.Controls.Add(Me.TabPagePas)
        Me.TabControl1Q.Controls.Add(Me.TabPageLnk)
        Me.TabControl1Q.ItemSize = New System.Drawing.Size(51, 18)
        Me.TabControl1Q.Location = New System.Drawing.Point(6, 6)
        Me.TabControl1Q.Name = "TabControl1Q"
        Me.TabControl1Q.SelectedIndex = 0
        Me.TabControl1Q.Size = New System.Drawing.Size(624, 284)
        Me.TabControl1Q.TabIndex = 0
        Me.TabControl1Q.TabStop = False
        '
        'TabPageRes
        '
        Me.TabPageRes.Controls.Add(Me.FpSpreadResulResQ)
        Me.TabPageRes.Location = New System.Drawing.Point(4, 22)
        Me.TabPageRes.Name = "TabPageRes"
        Me.TabPageRes.Size = New System.Drawing.Size(616, 258)
        Me.TabPageRes.TabIndex = 2
        Me.TabPageRes.Text = "Reservatórios"
        Me.TabPageRes.UseVisualStyleBackColor = True
        '
        'FpSpreadResulResQ
        '
        Me.FpSpreadResulResQ.About = "2.5.2009.2005"
        Me.FpSpreadResulResQ.AccessibleDescription = ""
        Me.FpSpreadResulResQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulResQ.EditModeReplace = True
        Me.FpSpreadResulResQ.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulResQ.Name = "FpSpreadResulResQ"
        Me.FpSpreadResulResQ.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulResQ_Sheet1})
        Me.FpSpreadResulResQ.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulResQ.TabIndex = 0
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulResQ.TextTipAppearance = TipAppearance1
        '
        'TabPageDem
        '
        Me.TabPageDem.Controls.Add(Me.FpSpreadResulDemQ)
        Me.TabPageDem.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDem.Name = "TabPageDem"
        Me.TabPageDem.Size = New System.Drawing.Size(616, 258)
        Me.TabPageDem.TabIndex = 0
        Me.TabPageDem.Text = "Demandas"
        Me.TabPageDem.UseVisualStyleBackColor = True
        '
        'FpSpreadResulDemQ
        '
        Me.FpSpreadResulDemQ.About = "2.5.2009.2005"
        Me.FpSpreadResulDemQ.AccessibleDescription = ""
        Me.FpSpreadResulDemQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulDemQ.EditModeReplace = True
        Me.FpSpreadResulDemQ.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulDemQ.Name = "FpSpreadResulDemQ"
        Me.FpSpreadResulDemQ.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulDemQ_Sheet1})
        Me.FpSpreadResulDemQ.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulDemQ.TabIndex = 0
        TipAppearance2.BackColor = System.Drawing.SystemColors.Info
        TipAppearance2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance2.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulDemQ.TextTipAppearance = TipAppearance2
        '
        'TabPagePas
        '
        Me.TabPagePas.Controls.Add(Me.FpSpreadResulPasQ)
        Me.TabPagePas.Location = New System.Drawing.Point(4, 22)
        Me.TabPagePas.Name = "TabPagePas"
        Me.TabPagePas.Size = New System.Drawing.Size(616, 258)
        Me.TabPagePas.TabIndex = 3
        Me.TabPagePas.Text = "Nós de passagem"
        Me.TabPagePas.UseVisualStyleBackColor = True
        '
        'FpSpreadResulPasQ
        '
        Me.FpSpreadResulPasQ.About = "2.5.2009.2005"
        Me.FpSpreadResulPasQ.AccessibleDescription = ""
        Me.FpSpreadResulPasQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulPasQ.EditModeReplace = True
        Me.FpSpreadResulPasQ.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulPasQ.Name = "FpSpreadResulPasQ"
        Me.FpSpreadResulPasQ.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulPasQ_Sheet1})
        Me.FpSpreadResulPasQ.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulPasQ.TabIndex = 0
        TipAppearance3.BackColor = System.Drawing.SystemColors.Info
        TipAppearance3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance3.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulPasQ.TextTipAppearance = TipAppearance3
        '
        'TabPageLnk
        '
        Me.TabPageLnk.Controls.Add(Me.FpSpreadResulLnkQ)
        Me.TabPageLnk.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLnk.Name = "TabPageLnk"
        Me.TabPageLnk.Size = New System.Drawing.Size(616, 258)
        Me.TabPageLnk.TabIndex = 1
        Me.TabPageLnk.Text = "Links"
        Me.TabPageLnk.UseVisualStyleBackColor = True
        '
        'FpSpreadResulLnkQ
        '
        Me.FpSpreadResulLnkQ.About = "2.5.2009.2005"
        Me.FpSpreadResulLnkQ.AccessibleDescription = ""
        Me.FpSpreadResulLnkQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulLnkQ.EditModeReplace = True
        Me.FpSpreadResulLnkQ.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulLnkQ.Name = "FpSpreadResulLnkQ"
        Me.FpSpreadResulLnkQ.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulLnkQ_Sheet1})
        Me.FpSpreadResulLnkQ.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulLnkQ.TabIndex = 0
        TipAppearance4.BackColor = System.Drawing.SystemColors.Info
        TipAppearance4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance4.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulLnkQ.TextTipAppearance = TipAppearance4
        '
        'TabControl2
        '
        Me.TabControl2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Location = New System.Drawing.Point(12, 3)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(652, 360)
        Me.TabControl2.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.tabResAloca)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(644, 334)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Outorga"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'tabResAloca
        '
        Me.tabResAloca.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabResAloca.Controls.Add(Me.TabPage3)
        Me.tabResAloca.Controls.Add(Me.TabPage4)
        Me.tabResAloca.Controls.Add(Me.TabPage5)
        Me.tabResAloca.Controls.Add(Me.TabPage6)
        Me.tabResAloca.Controls.Add(Me.tabResumo)
        Me.tabResAloca.ItemSize = New System.Drawing.Size(51, 18)
        Me.tabResAloca.Location = New System.Drawing.Point(6, 6)
        Me.tabResAloca.Name = "tabResAloca"
        Me.tabResAloca.SelectedIndex = 0
        Me.tabResAloca.Size = New System.Drawing.Size(624, 304)
        Me.tabResAloca.TabIndex = 2
        Me.tabResAloca.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.RBtnDemSem)
        Me.TabPage3.Controls.Add(Me.RBtnDemCom)
        Me.TabPage3.Controls.Add(Me.RBtnDemAll)
        Me.TabPage3.Controls.Add(Me.FpSpreadResulDem)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(616, 278)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Demandas"
        '
        'RBtnDemSem
        '
        Me.RBtnDemSem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RBtnDemSem.Location = New System.Drawing.Point(248, 252)
        Me.RBtnDemSem.Name = "RBtnDemSem"
        Me.RBtnDemSem.Size = New System.Drawing.Size(92, 20)
        Me.RBtnDemSem.TabIndex = 3
        Me.RBtnDemSem.Text = "Sem falhas"
        '
        'RBtnDemCom
        '
        Me.RBtnDemCom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RBtnDemCom.Location = New System.Drawing.Point(128, 252)
        Me.RBtnDemCom.Name = "RBtnDemCom"
        Me.RBtnDemCom.Size = New System.Drawing.Size(92, 20)
        Me.RBtnDemCom.TabIndex = 2
        Me.RBtnDemCom.Text = "Com falhas"
        '
        'RBtnDemAll
        '
        Me.RBtnDemAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RBtnDemAll.Location = New System.Drawing.Point(8, 252)
        Me.RBtnDemAll.Name = "RBtnDemAll"
        Me.RBtnDemAll.Size = New System.Drawing.Size(92, 20)
        Me.RBtnDemAll.TabIndex = 1
        Me.RBtnDemAll.Text = "Todas"
        '
        'FpSpreadResulDem
        '
        Me.FpSpreadResulDem.About = "2.5.2009.2005"
        Me.FpSpreadResulDem.AccessibleDescription = ""
        Me.FpSpreadResulDem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulDem.EditModeReplace = True
        Me.FpSpreadResulDem.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulDem.Name = "FpSpreadResulDem"
        Me.FpSpreadResulDem.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulDem_Sheet1})
        Me.FpSpreadResulDem.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulDem.TabIndex = 0
        TipAppearance5.BackColor = System.Drawing.SystemColors.Info
        TipAppearance5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance5.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulDem.TextTipAppearance = TipAppearance5
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RBtnLnkCom)
        Me.TabPage4.Controls.Add(Me.RBtnLnkAll)
        Me.TabPage4.Controls.Add(Me.FpSpreadResulLnk)
        Me.TabPage4.Controls.Add(Me.RBtnLnkSem)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(616, 278)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Links"
        '
        'RBtnLnkCom
        '
        Me.RBtnLnkCom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RBtnLnkCom.Location = New System.Drawing.Point(128, 252)
        Me.RBtnLnkCom.Name = "RBtnLnkCom"
        Me.RBtnLnkCom.Size = New System.Drawing.Size(92, 20)
        Me.RBtnLnkCom.TabIndex = 2
        Me.RBtnLnkCom.Text = "Com falhas"
        '
        'RBtnLnkAll
        '
        Me.RBtnLnkAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RBtnLnkAll.Location = New System.Drawing.Point(8, 252)
        Me.RBtnLnkAll.Name = "RBtnLnkAll"
        Me.RBtnLnkAll.Size = New System.Drawing.Size(92, 20)
        Me.RBtnLnkAll.TabIndex = 1
        Me.RBtnLnkAll.Text = "Todos"
        '
        'FpSpreadResulLnk
        '
        Me.FpSpreadResulLnk.About = "2.5.2009.2005"
        Me.FpSpreadResulLnk.AccessibleDescription = ""
        Me.FpSpreadResulLnk.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulLnk.EditModeReplace = True
        Me.FpSpreadResulLnk.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulLnk.Name = "FpSpreadResulLnk"
        Me.FpSpreadResulLnk.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulLnk_Sheet1})
        Me.FpSpreadResulLnk.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulLnk.TabIndex = 0
        TipAppearance6.BackColor = System.Drawing.SystemColors.Info
        TipAppearance6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance6.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulLnk.TextTipAppearance = TipAppearance6
        '
        'RBtnLnkSem
        '
        Me.RBtnLnkSem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RBtnLnkSem.Location = New System.Drawing.Point(248, 252)
        Me.RBtnLnkSem.Name = "RBtnLnkSem"
        Me.RBtnLnkSem.Size = New System.Drawing.Size(92, 20)
        Me.RBtnLnkSem.TabIndex = 3
        Me.RBtnLnkSem.Text = "Sem falhas"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.FpSpreadResulRes)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(616, 278)
        Me.TabPage5.TabIndex = 2
        Me.TabPage5.Text = "Reservatórios"
        '
        'FpSpreadResulRes
        '
        Me.FpSpreadResulRes.About = "2.5.2009.2005"
        Me.FpSpreadResulRes.AccessibleDescription = ""
        Me.FpSpreadResulRes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulRes.EditModeReplace = True
        Me.FpSpreadResulRes.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulRes.Name = "FpSpreadResulRes"
        Me.FpSpreadResulRes.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulRes_Sheet1})
        Me.FpSpreadResulRes.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulRes.TabIndex = 0
        TipAppearance7.BackColor = System.Drawing.SystemColors.Info
        TipAppearance7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance7.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulRes.TextTipAppearance = TipAppearance7
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.FpSpreadResulPas)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(616, 278)
        Me.TabPage6.TabIndex = 3
        Me.TabPage6.Text = "Nós de passagem"
        '
        'FpSpreadResulPas
        '
        Me.FpSpreadResulPas.About = "2.5.2009.2005"
        Me.FpSpreadResulPas.AccessibleDescription = ""
        Me.FpSpreadResulPas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulPas.EditModeReplace = True
        Me.FpSpreadResulPas.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResulPas.Name = "FpSpreadResulPas"
        Me.FpSpreadResulPas.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulPas_Sheet1})
        Me.FpSpreadResulPas.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulPas.TabIndex = 0
        TipAppearance8.BackColor = System.Drawing.SystemColors.Info
        TipAppearance8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance8.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulPas.TextTipAppearance = TipAppearance8
        '
        'tabResumo
        '
        Me.tabResumo.Controls.Add(Me.FpSpreadResulResum)
        Me.tabResumo.Location = New System.Drawing.Point(4, 22)
        Me.tabResumo.Name = "tabResumo"
        Me.tabResumo.Size = New System.Drawing.Size(616, 278)
        Me.tabResumo.TabIndex = 4
        Me.tabResumo.Text = "Resumo"
        Me.tabResumo.UseVisualStyleBackColor = True
        '
        'FpSpreadResulResum
        '
        Me.FpSpreadResulResum.About = "2.5.2009.2005"
        Me.FpSpreadResulResum.AccessibleDescription = ""
        Me.FpSpreadResulResum.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpreadResulResum.EditModeReplace = True
        Me.FpSpreadResulResum.Location = New System.Drawing.Point(8, 19)
        Me.FpSpreadResulResum.Name = "FpSpreadResulResum"
        Me.FpSpreadResulResum.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulResum_Sheet1})
        Me.FpSpreadResulResum.Size = New System.Drawing.Size(600, 240)
        Me.FpSpreadResulResum.TabIndex = 1
        TipAppearance9.BackColor = System.Drawing.SystemColors.Info
        TipAppearance9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance9.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulResum.TextTipAppearance = TipAppearance9
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TabControl1Q)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(644, 334)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Qualidade"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'frmResul
        '
        Me.AcceptButton = Me.BtnOk
        Me.CancelButton = Me.BtnOk
        Me.ClientSize = New System.Drawing.Size(677, 410)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmResul"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Resultados"
        Me.TabControl1Q.ResumeLayout(False)
        Me.TabPageRes.ResumeLayout(False)
        CType(Me.FpSpreadResulResQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulResQ_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDem.ResumeLayout(False)
        CType(Me.FpSpreadResulDemQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulDemQ_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPagePas.ResumeLayout(False)
        CType(Me.FpSpreadResulPasQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulPasQ_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageLnk.ResumeLayout(False)
        CType(Me.FpSpreadResulLnkQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulLnkQ_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.tabResAloca.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.FpSpreadResulDem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulDem_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.FpSpreadResulLnk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulLnk_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        CType(Me.FpSpreadResulRes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulRes_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.FpSpreadResulPas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulPas_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabResumo.ResumeLayout(False)
        CType(Me.FpSpreadResulResum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulResum_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents TabControl1Q As System.Windows.Forms.TabControl
    Friend WithEvents FpSpreadResulDemQ As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulDemQ_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpreadResulLnkQ As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulLnkQ_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpreadResulResQ As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulResQ_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpreadResulPasQ As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulPasQ_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents TabPageDem As System.Windows.Forms.TabPage
    Friend WithEvents TabPageLnk As System.Windows.Forms.TabPage
    Friend WithEvents TabPageRes As System.Windows.Forms.TabPage
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tabResAloca As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents RBtnDemSem As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnDemCom As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnDemAll As System.Windows.Forms.RadioButton
    Friend WithEvents FpSpreadResulDem As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulDem_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents RBtnLnkCom As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnLnkAll As System.Windows.Forms.RadioButton
    Friend WithEvents FpSpreadResulLnk As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulLnk_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents RBtnLnkSem As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents FpSpreadResulRes As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulRes_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents FpSpreadResulPas As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulPas_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents tabResumo As System.Windows.Forms.TabPage
    Friend WithEvents FpSpreadResulResum As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResulResum_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents TabPagePas As System.Windows.Forms.TabPage
End Class
