<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDadRes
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
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDadRes))
        Me.botCancelar = New System.Windows.Forms.Button()
        Me.botOk = New System.Windows.Forms.Button()
        Me.grpCond = New System.Windows.Forms.GroupBox()
        Me.sprCond = New FarPoint.Win.Spread.FpSpread()
        Me.sprCond_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TxtQreg = New System.Windows.Forms.TextBox()
        Me.LblQreg = New System.Windows.Forms.Label()
        Me.TxtNome = New System.Windows.Forms.TextBox()
        Me.LblNome = New System.Windows.Forms.Label()
        Me.gprNoPassagem = New System.Windows.Forms.GroupBox()
        Me.txtCoefAerDiss = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtVolRes = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpCond.SuspendLayout()
        CType(Me.sprCond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprCond_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gprNoPassagem.SuspendLayout()
        Me.SuspendLayout()
        '
        'botCancelar
        '
        Me.botCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botCancelar.Location = New System.Drawing.Point(381, 276)
        Me.botCancelar.Name = "botCancelar"
        Me.botCancelar.Size = New System.Drawing.Size(80, 24)
        Me.botCancelar.TabIndex = 2
        Me.botCancelar.Text = "Cancelar"
        '
        'botOk
        '
        Me.botOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.botOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botOk.Location = New System.Drawing.Point(293, 276)
        Me.botOk.Name = "botOk"
        Me.botOk.Size = New System.Drawing.Size(80, 24)
        Me.botOk.TabIndex = 1
        Me.botOk.Text = "Ok"
        '
        'grpCond
        '
        Me.grpCond.Controls.Add(Me.sprCond)
        Me.grpCond.Location = New System.Drawing.Point(293, 12)
        Me.grpCond.Name = "grpCond"
        Me.grpCond.Size = New System.Drawing.Size(268, 256)
        Me.grpCond.TabIndex = 0
        Me.grpCond.TabStop = False
        Me.grpCond.Text = "Condição inicial - Dados de Qualidade"
        '
        'sprCond
        '
        Me.sprCond.About = "2.5.2009.2005"
        Me.sprCond.AccessibleDescription = ""
        Me.sprCond.EditModeReplace = True
        Me.sprCond.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprCond.Location = New System.Drawing.Point(12, 20)
        Me.sprCond.Name = "sprCond"
        Me.sprCond.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprCond_Sheet1})
        Me.sprCond.Size = New System.Drawing.Size(244, 224)
        Me.sprCond.TabIndex = 0
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.sprCond.TextTipAppearance = TipAppearance1
        Me.sprCond.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'sprCond_Sheet1
        '
        '
        'TxtQreg
        '
        Me.TxtQreg.Location = New System.Drawing.Point(169, 49)
        Me.TxtQreg.Name = "TxtQreg"
        Me.TxtQreg.Size = New System.Drawing.Size(86, 20)
        Me.TxtQreg.TabIndex = 7
        '
        'LblQreg
        '
        Me.LblQreg.AutoSize = True
        Me.LblQreg.Location = New System.Drawing.Point(17, 53)
        Me.LblQreg.Name = "LblQreg"
        Me.LblQreg.Size = New System.Drawing.Size(130, 13)
        Me.LblQreg.TabIndex = 9
        Me.LblQreg.Text = "Vazão regularizada (m³/s):"
        '
        'TxtNome
        '
        Me.TxtNome.Location = New System.Drawing.Point(169, 21)
        Me.TxtNome.Name = "TxtNome"
        Me.TxtNome.Size = New System.Drawing.Size(86, 20)
        Me.TxtNome.TabIndex = 6
        '
        'LblNome
        '
        Me.LblNome.AutoSize = True
        Me.LblNome.Location = New System.Drawing.Point(17, 25)
        Me.LblNome.Name = "LblNome"
        Me.LblNome.Size = New System.Drawing.Size(38, 13)
        Me.LblNome.TabIndex = 8
        Me.LblNome.Text = "Nome:"
        '
        'gprNoPassagem
        '
        Me.gprNoPassagem.Controls.Add(Me.txtCoefAerDiss)
        Me.gprNoPassagem.Controls.Add(Me.Label2)
        Me.gprNoPassagem.Controls.Add(Me.txtVolRes)
        Me.gprNoPassagem.Controls.Add(Me.Label1)
        Me.gprNoPassagem.Controls.Add(Me.LblNome)
        Me.gprNoPassagem.Controls.Add(Me.TxtQreg)
        Me.gprNoPassagem.Controls.Add(Me.TxtNome)
        Me.gprNoPassagem.Controls.Add(Me.LblQreg)
        Me.gprNoPassagem.Location = New System.Drawing.Point(3, 12)
        Me.gprNoPassagem.Name = "gprNoPassagem"
        Me.gprNoPassagem.Size = New System.Drawing.Size(284, 156)
        Me.gprNoPassagem.TabIndex = 15
        Me.gprNoPassagem.TabStop = False
        Me.gprNoPassagem.Text = "Outorga"
        '
        'txtCoefAerDiss
        '
        Me.txtCoefAerDiss.Location = New System.Drawing.Point(169, 79)
        Me.txtCoefAerDiss.Name = "txtCoefAerDiss"
        Me.txtCoefAerDiss.Size = New System.Drawing.Size(86, 20)
        Me.txtCoefAerDiss.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Coef. de Aeração na Diss. (%)"
        '
        'txtVolRes
        '
        Me.txtVolRes.Location = New System.Drawing.Point(169, 108)
        Me.txtVolRes.Name = "txtVolRes"
        Me.txtVolRes.Size = New System.Drawing.Size(86, 20)
        Me.txtVolRes.TabIndex = 10
        Me.txtVolRes.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Volume do Res. (hm³):"
        Me.Label1.Visible = False
        '
        'frmDadRes
        '
        Me.AcceptButton = Me.botOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botCancelar
        Me.ClientSize = New System.Drawing.Size(605, 303)
        Me.Controls.Add(Me.gprNoPassagem)
        Me.Controls.Add(Me.grpCond)
        Me.Controls.Add(Me.botCancelar)
        Me.Controls.Add(Me.botOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmDadRes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Dados do reservatório"
        Me.grpCond.ResumeLayout(False)
        CType(Me.sprCond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprCond_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gprNoPassagem.ResumeLayout(False)
        Me.gprNoPassagem.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents botCancelar As System.Windows.Forms.Button
    Friend WithEvents botOk As System.Windows.Forms.Button
    Friend WithEvents grpCond As System.Windows.Forms.GroupBox
    Friend WithEvents sprCond As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprCond_Sheet1 As FarPoint.Win.Spread.SheetView
    Public WithEvents TxtQreg As System.Windows.Forms.TextBox
    Friend WithEvents LblQreg As System.Windows.Forms.Label
    Public WithEvents TxtNome As System.Windows.Forms.TextBox
    Friend WithEvents LblNome As System.Windows.Forms.Label
    Friend WithEvents gprNoPassagem As System.Windows.Forms.GroupBox
    Public WithEvents txtCoefAerDiss As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtVolRes As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
