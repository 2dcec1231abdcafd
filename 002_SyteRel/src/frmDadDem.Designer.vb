<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDadDem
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TipAppearance2 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim TipAppearance3 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDadDem))
        Me.botCancelar = New System.Windows.Forms.Button()
        Me.botOk = New System.Windows.Forms.Button()
        Me.grpLanc = New System.Windows.Forms.GroupBox()
        Me.lblLanc = New System.Windows.Forms.Label()
        Me.lbTxtlLanc = New System.Windows.Forms.Label()
        Me.sprLanc = New FarPoint.Win.Spread.FpSpread()
        Me.sprLanc_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.grpTrat = New System.Windows.Forms.GroupBox()
        Me.sprTrat = New FarPoint.Win.Spread.FpSpread()
        Me.sprTrat_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.cboPtoLanc = New System.Windows.Forms.ComboBox()
        Me.lblPtoLanc = New System.Windows.Forms.Label()
        Me.txtLanc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtDemPrior = New System.Windows.Forms.TextBox()
        Me.LblDemPrior = New System.Windows.Forms.Label()
        Me.TxtDem = New System.Windows.Forms.TextBox()
        Me.LblDem = New System.Windows.Forms.Label()
        Me.TxtNome = New System.Windows.Forms.TextBox()
        Me.LblNome = New System.Windows.Forms.Label()
        Me.gprDemanda = New System.Windows.Forms.GroupBox()
        Me.txtLancNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNomeNo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gprNoPassagem = New System.Windows.Forms.GroupBox()
        Me.txtCoefDiss = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpLanc.SuspendLayout()
        CType(Me.sprLanc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprLanc_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTrat.SuspendLayout()
        CType(Me.sprTrat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprTrat_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gprDemanda.SuspendLayout()
        Me.gprNoPassagem.SuspendLayout()
        Me.SuspendLayout()
        '
        'botCancelar
        '
        Me.botCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botCancelar.Location = New System.Drawing.Point(517, 416)
        Me.botCancelar.Name = "botCancelar"
        Me.botCancelar.Size = New System.Drawing.Size(80, 24)
        Me.botCancelar.TabIndex = 4
        Me.botCancelar.Text = "Cancelar"
        '
        'botOk
        '
        Me.botOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botOk.Location = New System.Drawing.Point(429, 416)
        Me.botOk.Name = "botOk"
        Me.botOk.Size = New System.Drawing.Size(80, 24)
        Me.botOk.TabIndex = 3
        Me.botOk.Text = "Ok"
        '
        'grpLanc
        '
        Me.grpLanc.Controls.Add(Me.lblLanc)
        Me.grpLanc.Controls.Add(Me.lbTxtlLanc)
        Me.grpLanc.Controls.Add(Me.sprLanc)
        Me.grpLanc.Location = New System.Drawing.Point(329, 8)
        Me.grpLanc.Name = "grpLanc"
        Me.grpLanc.Size = New System.Drawing.Size(268, 276)
        Me.grpLanc.TabIndex = 5
        Me.grpLanc.TabStop = False
        Me.grpLanc.Text = "Lançamento"
        '
        'lblLanc
        '
        Me.lblLanc.AutoSize = True
        Me.lblLanc.Location = New System.Drawing.Point(120, 20)
        Me.lblLanc.Name = "lblLanc"
        Me.lblLanc.Size = New System.Drawing.Size(40, 13)
        Me.lblLanc.TabIndex = 9
        Me.lblLanc.Text = "0.0000"
        '
        'lbTxtlLanc
        '
        Me.lbTxtlLanc.AutoSize = True
        Me.lbTxtlLanc.Location = New System.Drawing.Point(12, 20)
        Me.lbTxtlLanc.Name = "lbTxtlLanc"
        Me.lbTxtlLanc.Size = New System.Drawing.Size(102, 13)
        Me.lbTxtlLanc.TabIndex = 8
        Me.lbTxtlLanc.Text = "Lançamento  (m³/s):"
        '
        'sprLanc
        '
        Me.sprLanc.About = "2.5.2009.2005"
        Me.sprLanc.AccessibleDescription = ""
        Me.sprLanc.EditModeReplace = True
        Me.sprLanc.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprLanc.Location = New System.Drawing.Point(12, 40)
        Me.sprLanc.Name = "sprLanc"
        Me.sprLanc.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprLanc_Sheet1})
        Me.sprLanc.Size = New System.Drawing.Size(244, 224)
        Me.sprLanc.TabIndex = 7
        TipAppearance2.BackColor = System.Drawing.SystemColors.Info
        TipAppearance2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance2.ForeColor = System.Drawing.SystemColors.InfoText
        Me.sprLanc.TextTipAppearance = TipAppearance2
        Me.sprLanc.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'grpTrat
        '
        Me.grpTrat.Controls.Add(Me.sprTrat)
        Me.grpTrat.Location = New System.Drawing.Point(329, 292)
        Me.grpTrat.Name = "grpTrat"
        Me.grpTrat.Size = New System.Drawing.Size(268, 116)
        Me.grpTrat.TabIndex = 6
        Me.grpTrat.TabStop = False
        Me.grpTrat.Text = "Tratamento (%)"
        '
        'sprTrat
        '
        Me.sprTrat.About = "2.5.2009.2005"
        Me.sprTrat.AccessibleDescription = ""
        Me.sprTrat.EditModeReplace = True
        Me.sprTrat.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprTrat.Location = New System.Drawing.Point(12, 20)
        Me.sprTrat.Name = "sprTrat"
        Me.sprTrat.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprTrat_Sheet1})
        Me.sprTrat.Size = New System.Drawing.Size(244, 84)
        Me.sprTrat.TabIndex = 7
        TipAppearance3.BackColor = System.Drawing.SystemColors.Info
        TipAppearance3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance3.ForeColor = System.Drawing.SystemColors.InfoText
        Me.sprTrat.TextTipAppearance = TipAppearance3
        Me.sprTrat.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'cboPtoLanc
        '
        Me.cboPtoLanc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPtoLanc.FormattingEnabled = True
        Me.cboPtoLanc.Location = New System.Drawing.Point(134, 135)
        Me.cboPtoLanc.Name = "cboPtoLanc"
        Me.cboPtoLanc.Size = New System.Drawing.Size(152, 21)
        Me.cboPtoLanc.Sorted = True
        Me.cboPtoLanc.TabIndex = 16
        '
        'lblPtoLanc
        '
        Me.lblPtoLanc.AutoSize = True
        Me.lblPtoLanc.Location = New System.Drawing.Point(17, 139)
        Me.lblPtoLanc.Name = "lblPtoLanc"
        Me.lblPtoLanc.Size = New System.Drawing.Size(111, 13)
        Me.lblPtoLanc.TabIndex = 21
        Me.lblPtoLanc.Text = "Ponto de lançamento:"
        '
        'txtLanc
        '
        Me.txtLanc.Location = New System.Drawing.Point(152, 107)
        Me.txtLanc.Name = "txtLanc"
        Me.txtLanc.Size = New System.Drawing.Size(134, 20)
        Me.txtLanc.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Retorno (% da Demanda):"
        '
        'TxtDemPrior
        '
        Me.TxtDemPrior.Location = New System.Drawing.Point(134, 79)
        Me.TxtDemPrior.Name = "TxtDemPrior"
        Me.TxtDemPrior.Size = New System.Drawing.Size(152, 20)
        Me.TxtDemPrior.TabIndex = 14
        '
        'LblDemPrior
        '
        Me.LblDemPrior.AutoSize = True
        Me.LblDemPrior.Location = New System.Drawing.Point(17, 83)
        Me.LblDemPrior.Name = "LblDemPrior"
        Me.LblDemPrior.Size = New System.Drawing.Size(57, 13)
        Me.LblDemPrior.TabIndex = 19
        Me.LblDemPrior.Text = "Prioridade:"
        '
        'TxtDem
        '
        Me.TxtDem.Location = New System.Drawing.Point(134, 51)
        Me.TxtDem.Name = "TxtDem"
        Me.TxtDem.Size = New System.Drawing.Size(152, 20)
        Me.TxtDem.TabIndex = 13
        '
        'LblDem
        '
        Me.LblDem.AutoSize = True
        Me.LblDem.Location = New System.Drawing.Point(17, 55)
        Me.LblDem.Name = "LblDem"
        Me.LblDem.Size = New System.Drawing.Size(86, 13)
        Me.LblDem.TabIndex = 18
        Me.LblDem.Text = "Demanda (m³/s):"
        '
        'TxtNome
        '
        Me.TxtNome.Location = New System.Drawing.Point(134, 23)
        Me.TxtNome.Name = "TxtNome"
        Me.TxtNome.Size = New System.Drawing.Size(152, 20)
        Me.TxtNome.TabIndex = 12
        '
        'LblNome
        '
        Me.LblNome.AutoSize = True
        Me.LblNome.Location = New System.Drawing.Point(17, 27)
        Me.LblNome.Name = "LblNome"
        Me.LblNome.Size = New System.Drawing.Size(38, 13)
        Me.LblNome.TabIndex = 17
        Me.LblNome.Text = "Nome:"
        '
        'gprDemanda
        '
        Me.gprDemanda.Controls.Add(Me.LblNome)
        Me.gprDemanda.Controls.Add(Me.cboPtoLanc)
        Me.gprDemanda.Controls.Add(Me.TxtNome)
        Me.gprDemanda.Controls.Add(Me.lblPtoLanc)
        Me.gprDemanda.Controls.Add(Me.LblDem)
        Me.gprDemanda.Controls.Add(Me.txtLanc)
        Me.gprDemanda.Controls.Add(Me.TxtDem)
        Me.gprDemanda.Controls.Add(Me.Label1)
        Me.gprDemanda.Controls.Add(Me.LblDemPrior)
        Me.gprDemanda.Controls.Add(Me.TxtDemPrior)
        Me.gprDemanda.Location = New System.Drawing.Point(12, 8)
        Me.gprDemanda.Name = "gprDemanda"
        Me.gprDemanda.Size = New System.Drawing.Size(308, 182)
        Me.gprDemanda.TabIndex = 8
        Me.gprDemanda.TabStop = False
        Me.gprDemanda.Text = "Outorga / Demanda"
        '
        'txtLancNo
        '
        Me.txtLancNo.Location = New System.Drawing.Point(133, 50)
        Me.txtLancNo.Name = "txtLancNo"
        Me.txtLancNo.Size = New System.Drawing.Size(152, 20)
        Me.txtLancNo.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Lançamento (m³/s):"
        '
        'txtNomeNo
        '
        Me.txtNomeNo.Location = New System.Drawing.Point(133, 22)
        Me.txtNomeNo.Name = "txtNomeNo"
        Me.txtNomeNo.Size = New System.Drawing.Size(152, 20)
        Me.txtNomeNo.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Nome:"
        '
        'gprNoPassagem
        '
        Me.gprNoPassagem.Controls.Add(Me.txtCoefDiss)
        Me.gprNoPassagem.Controls.Add(Me.Label4)
        Me.gprNoPassagem.Controls.Add(Me.Label3)
        Me.gprNoPassagem.Controls.Add(Me.txtLancNo)
        Me.gprNoPassagem.Controls.Add(Me.txtNomeNo)
        Me.gprNoPassagem.Controls.Add(Me.Label2)
        Me.gprNoPassagem.Location = New System.Drawing.Point(12, 8)
        Me.gprNoPassagem.Name = "gprNoPassagem"
        Me.gprNoPassagem.Size = New System.Drawing.Size(308, 108)
        Me.gprNoPassagem.TabIndex = 13
        Me.gprNoPassagem.TabStop = False
        Me.gprNoPassagem.Text = "Outorga / Nó Passagem"
        '
        'txtCoefDiss
        '
        Me.txtCoefDiss.Location = New System.Drawing.Point(199, 78)
        Me.txtCoefDiss.Name = "txtCoefDiss"
        Me.txtCoefDiss.Size = New System.Drawing.Size(86, 20)
        Me.txtCoefDiss.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(177, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Coef. de Aeração na Dissipação (%)"
        '
        'frmDadDem
        '
        Me.AcceptButton = Me.botOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botCancelar
        Me.ClientSize = New System.Drawing.Size(607, 446)
        Me.Controls.Add(Me.gprNoPassagem)
        Me.Controls.Add(Me.gprDemanda)
        Me.Controls.Add(Me.grpTrat)
        Me.Controls.Add(Me.grpLanc)
        Me.Controls.Add(Me.botCancelar)
        Me.Controls.Add(Me.botOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmDadDem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.grpLanc.ResumeLayout(False)
        Me.grpLanc.PerformLayout()
        CType(Me.sprLanc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprLanc_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTrat.ResumeLayout(False)
        CType(Me.sprTrat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprTrat_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gprDemanda.ResumeLayout(False)
        Me.gprDemanda.PerformLayout()
        Me.gprNoPassagem.ResumeLayout(False)
        Me.gprNoPassagem.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents botCancelar As System.Windows.Forms.Button
    Friend WithEvents botOk As System.Windows.Forms.Button
    Friend WithEvents grpLanc As System.Windows.Forms.GroupBox
    Friend WithEvents sprLanc As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprLanc_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents grpTrat As System.Windows.Forms.GroupBox
    Friend WithEvents sprTrat As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprTrat_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lbTxtlLanc As System.Windows.Forms.Label
    Friend WithEvents lblLanc As System.Windows.Forms.Label
    Friend WithEvents cboPtoLanc As System.Windows.Forms.ComboBox
    Friend WithEvents lblPtoLanc As System.Windows.Forms.Label
    Friend WithEvents txtLanc As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtDemPrior As System.Windows.Forms.TextBox
    Friend WithEvents LblDemPrior As System.Windows.Forms.Label
    Friend WithEvents TxtDem As System.Windows.Forms.TextBox
    Friend WithEvents LblDem As System.Windows.Forms.Label
    Friend WithEvents TxtNome As System.Windows.Forms.TextBox
    Friend WithEvents LblNome As System.Windows.Forms.Label
    Friend WithEvents gprDemanda As System.Windows.Forms.GroupBox
    Friend WithEvents txtLancNo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNomeNo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gprNoPassagem As System.Windows.Forms.GroupBox
    Public WithEvents txtCoefDiss As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
