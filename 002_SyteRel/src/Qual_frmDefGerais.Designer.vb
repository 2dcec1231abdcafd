<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Qual_frmDefGerais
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Qual_frmDefGerais))
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.botCancelar = New System.Windows.Forms.Button
        Me.botOk = New System.Windows.Forms.Button
        Me.grpSimular = New System.Windows.Forms.GroupBox
        Me.chkNitro = New System.Windows.Forms.CheckBox
        Me.chkAlgas = New System.Windows.Forms.CheckBox
        Me.chkOD = New System.Windows.Forms.CheckBox
        Me.chkDBO = New System.Windows.Forms.CheckBox
        Me.chkTDS = New System.Windows.Forms.CheckBox
        Me.chkFosf = New System.Windows.Forms.CheckBox
        Me.chkColi = New System.Windows.Forms.CheckBox
        Me.grpCond = New System.Windows.Forms.GroupBox
        Me.sprCond = New FarPoint.Win.Spread.FpSpread
        Me.sprCond_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.botClasses = New System.Windows.Forms.Button
        Me.grpVelocidade = New System.Windows.Forms.GroupBox
        Me.rbtnManu = New System.Windows.Forms.RadioButton
        Me.rbtnAuto = New System.Windows.Forms.RadioButton
        Me.grpSimular.SuspendLayout()
        Me.grpCond.SuspendLayout()
        CType(Me.sprCond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprCond_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpVelocidade.SuspendLayout()
        Me.SuspendLayout()
        '
        'botCancelar
        '
        Me.botCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botCancelar.Location = New System.Drawing.Point(476, 280)
        Me.botCancelar.Name = "botCancelar"
        Me.botCancelar.Size = New System.Drawing.Size(80, 24)
        Me.botCancelar.TabIndex = 5
        Me.botCancelar.Text = "Cancelar"
        '
        'botOk
        '
        Me.botOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.botOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botOk.Location = New System.Drawing.Point(388, 280)
        Me.botOk.Name = "botOk"
        Me.botOk.Size = New System.Drawing.Size(80, 24)
        Me.botOk.TabIndex = 4
        Me.botOk.Text = "Ok"
        '
        'grpSimular
        '
        Me.grpSimular.Controls.Add(Me.chkNitro)
        Me.grpSimular.Controls.Add(Me.chkAlgas)
        Me.grpSimular.Controls.Add(Me.chkOD)
        Me.grpSimular.Controls.Add(Me.chkDBO)
        Me.grpSimular.Controls.Add(Me.chkTDS)
        Me.grpSimular.Controls.Add(Me.chkFosf)
        Me.grpSimular.Controls.Add(Me.chkColi)
        Me.grpSimular.Location = New System.Drawing.Point(288, 12)
        Me.grpSimular.Name = "grpSimular"
        Me.grpSimular.Size = New System.Drawing.Size(268, 188)
        Me.grpSimular.TabIndex = 1
        Me.grpSimular.TabStop = False
        Me.grpSimular.Text = "Simular as seguintes variáveis"
        '
        'chkNitro
        '
        Me.chkNitro.AutoSize = True
        Me.chkNitro.Location = New System.Drawing.Point(16, 164)
        Me.chkNitro.Name = "chkNitro"
        Me.chkNitro.Size = New System.Drawing.Size(113, 17)
        Me.chkNitro.TabIndex = 6
        Me.chkNitro.Text = "Ciclo do nitrogênio"
        Me.chkNitro.UseVisualStyleBackColor = True
        '
        'chkAlgas
        '
        Me.chkAlgas.AutoSize = True
        Me.chkAlgas.Location = New System.Drawing.Point(16, 140)
        Me.chkAlgas.Name = "chkAlgas"
        Me.chkAlgas.Size = New System.Drawing.Size(52, 17)
        Me.chkAlgas.TabIndex = 5
        Me.chkAlgas.Text = "Algas"
        Me.chkAlgas.UseVisualStyleBackColor = True
        '
        'chkOD
        '
        Me.chkOD.AutoSize = True
        Me.chkOD.Location = New System.Drawing.Point(16, 92)
        Me.chkOD.Name = "chkOD"
        Me.chkOD.Size = New System.Drawing.Size(139, 17)
        Me.chkOD.TabIndex = 3
        Me.chkOD.Text = "OD - oxigênio dissolvido"
        Me.chkOD.UseVisualStyleBackColor = True
        '
        'chkDBO
        '
        Me.chkDBO.AutoSize = True
        Me.chkDBO.Location = New System.Drawing.Point(16, 68)
        Me.chkDBO.Name = "chkDBO"
        Me.chkDBO.Size = New System.Drawing.Size(214, 17)
        Me.chkDBO.TabIndex = 2
        Me.chkDBO.Text = "DBO - demanda bioquímica de oxigênio"
        Me.chkDBO.UseVisualStyleBackColor = True
        '
        'chkTDS
        '
        Me.chkTDS.AutoSize = True
        Me.chkTDS.Location = New System.Drawing.Point(16, 116)
        Me.chkTDS.Name = "chkTDS"
        Me.chkTDS.Size = New System.Drawing.Size(171, 17)
        Me.chkTDS.TabIndex = 4
        Me.chkTDS.Text = "TDS - sólidos totais dissolvidos"
        Me.chkTDS.UseVisualStyleBackColor = True
        '
        'chkFosf
        '
        Me.chkFosf.AutoSize = True
        Me.chkFosf.Location = New System.Drawing.Point(16, 44)
        Me.chkFosf.Name = "chkFosf"
        Me.chkFosf.Size = New System.Drawing.Size(84, 17)
        Me.chkFosf.TabIndex = 1
        Me.chkFosf.Text = "Fósforo total"
        Me.chkFosf.UseVisualStyleBackColor = True
        '
        'chkColi
        '
        Me.chkColi.AutoSize = True
        Me.chkColi.Location = New System.Drawing.Point(16, 20)
        Me.chkColi.Name = "chkColi"
        Me.chkColi.Size = New System.Drawing.Size(102, 17)
        Me.chkColi.TabIndex = 0
        Me.chkColi.Text = "Coliformes totais"
        Me.chkColi.UseVisualStyleBackColor = True
        '
        'grpCond
        '
        Me.grpCond.Controls.Add(Me.sprCond)
        Me.grpCond.Location = New System.Drawing.Point(12, 12)
        Me.grpCond.Name = "grpCond"
        Me.grpCond.Size = New System.Drawing.Size(268, 260)
        Me.grpCond.TabIndex = 0
        Me.grpCond.TabStop = False
        Me.grpCond.Text = "Condição natural"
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
        'botClasses
        '
        Me.botClasses.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botClasses.Location = New System.Drawing.Point(12, 280)
        Me.botClasses.Name = "botClasses"
        Me.botClasses.Size = New System.Drawing.Size(268, 24)
        Me.botClasses.TabIndex = 3
        Me.botClasses.Text = "Classes de qualidade"
        '
        'grpVelocidade
        '
        Me.grpVelocidade.Controls.Add(Me.rbtnManu)
        Me.grpVelocidade.Controls.Add(Me.rbtnAuto)
        Me.grpVelocidade.Location = New System.Drawing.Point(288, 204)
        Me.grpVelocidade.Name = "grpVelocidade"
        Me.grpVelocidade.Size = New System.Drawing.Size(268, 68)
        Me.grpVelocidade.TabIndex = 2
        Me.grpVelocidade.TabStop = False
        Me.grpVelocidade.Text = "Velocidade do escoamento"
        '
        'rbtnManu
        '
        Me.rbtnManu.AutoSize = True
        Me.rbtnManu.Location = New System.Drawing.Point(16, 44)
        Me.rbtnManu.Name = "rbtnManu"
        Me.rbtnManu.Size = New System.Drawing.Size(99, 17)
        Me.rbtnManu.TabIndex = 1
        Me.rbtnManu.TabStop = True
        Me.rbtnManu.Text = "Entrada manual"
        Me.rbtnManu.UseVisualStyleBackColor = True
        '
        'rbtnAuto
        '
        Me.rbtnAuto.AutoSize = True
        Me.rbtnAuto.Location = New System.Drawing.Point(16, 20)
        Me.rbtnAuto.Name = "rbtnAuto"
        Me.rbtnAuto.Size = New System.Drawing.Size(115, 17)
        Me.rbtnAuto.TabIndex = 0
        Me.rbtnAuto.TabStop = True
        Me.rbtnAuto.Text = "Cálculo automático"
        Me.rbtnAuto.UseVisualStyleBackColor = True
        '
        'Qual_frmDefGerais
        '
        Me.AcceptButton = Me.botOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botCancelar
        Me.ClientSize = New System.Drawing.Size(570, 318)
        Me.Controls.Add(Me.grpVelocidade)
        Me.Controls.Add(Me.botClasses)
        Me.Controls.Add(Me.grpCond)
        Me.Controls.Add(Me.grpSimular)
        Me.Controls.Add(Me.botCancelar)
        Me.Controls.Add(Me.botOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "Qual_frmDefGerais"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Variáveis de qualidade da água"
        Me.grpSimular.ResumeLayout(False)
        Me.grpSimular.PerformLayout()
        Me.grpCond.ResumeLayout(False)
        CType(Me.sprCond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprCond_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpVelocidade.ResumeLayout(False)
        Me.grpVelocidade.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents botCancelar As System.Windows.Forms.Button
    Friend WithEvents botOk As System.Windows.Forms.Button
    Friend WithEvents grpSimular As System.Windows.Forms.GroupBox
    Friend WithEvents chkColi As System.Windows.Forms.CheckBox
    Friend WithEvents chkNitro As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlgas As System.Windows.Forms.CheckBox
    Friend WithEvents chkOD As System.Windows.Forms.CheckBox
    Friend WithEvents chkDBO As System.Windows.Forms.CheckBox
    Friend WithEvents chkTDS As System.Windows.Forms.CheckBox
    Friend WithEvents chkFosf As System.Windows.Forms.CheckBox
    Friend WithEvents grpCond As System.Windows.Forms.GroupBox
    Friend WithEvents sprCond As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprCond_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents botClasses As System.Windows.Forms.Button
    Friend WithEvents grpVelocidade As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnManu As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAuto As System.Windows.Forms.RadioButton

End Class
