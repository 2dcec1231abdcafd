Partial Class frmResulRio
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FpSpreadResul As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadResul_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents tchResul As Steema.TeeChart.TChart
    Friend WithEvents BtnPlan As System.Windows.Forms.Button
    Friend WithEvents BtnGraf As System.Windows.Forms.Button
    Friend WithEvents RBtnSem As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnCom As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnAll As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSair As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResulRio))
        Me.BtnSair = New System.Windows.Forms.Button
        Me.FpSpreadResul = New FarPoint.Win.Spread.FpSpread
        Me.FpSpreadResul_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.tchResul = New Steema.TeeChart.TChart
        Me.BtnPlan = New System.Windows.Forms.Button
        Me.BtnGraf = New System.Windows.Forms.Button
        Me.RBtnSem = New System.Windows.Forms.RadioButton
        Me.RBtnCom = New System.Windows.Forms.RadioButton
        Me.RBtnAll = New System.Windows.Forms.RadioButton
        CType(Me.FpSpreadResul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResul_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnSair
        '
        Me.BtnSair.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnSair.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSair.Location = New System.Drawing.Point(548, 376)
        Me.BtnSair.Name = "BtnSair"
        Me.BtnSair.Size = New System.Drawing.Size(80, 24)
        Me.BtnSair.TabIndex = 5
        Me.BtnSair.Text = "Sair"
        '
        'FpSpreadResul
        '
        Me.FpSpreadResul.About = "2.5.2009.2005"
        Me.FpSpreadResul.AccessibleDescription = ""
        Me.FpSpreadResul.EditModeReplace = True
        Me.FpSpreadResul.Location = New System.Drawing.Point(8, 8)
        Me.FpSpreadResul.Name = "FpSpreadResul"
        Me.FpSpreadResul.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResul_Sheet1})
        Me.FpSpreadResul.Size = New System.Drawing.Size(204, 140)
        Me.FpSpreadResul.TabIndex = 0
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResul.TextTipAppearance = TipAppearance1
        '
        'tchResul
        '
        Me.tchResul.Axes.Left.Title.Lines = New String() {""}
        Me.tchResul.Cursor = System.Windows.Forms.Cursors.Default
        Me.tchResul.Header.Lines = New String() {""}
        Me.tchResul.Location = New System.Drawing.Point(220, 8)
        Me.tchResul.Name = "tchResul"
        Me.tchResul.Panel.MarginBottom = 1
        Me.tchResul.Panel.MarginLeft = 1
        Me.tchResul.Panel.MarginRight = 1
        Me.tchResul.Panel.MarginTop = 2
        Me.tchResul.Size = New System.Drawing.Size(204, 140)
        Me.tchResul.TabIndex = 1
        Me.tchResul.TabStop = False
        '
        'BtnPlan
        '
        Me.BtnPlan.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnPlan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPlan.Location = New System.Drawing.Point(364, 376)
        Me.BtnPlan.Name = "BtnPlan"
        Me.BtnPlan.Size = New System.Drawing.Size(80, 24)
        Me.BtnPlan.TabIndex = 6
        Me.BtnPlan.Text = "Planilha"
        '
        'BtnGraf
        '
        Me.BtnGraf.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnGraf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnGraf.Location = New System.Drawing.Point(456, 376)
        Me.BtnGraf.Name = "BtnGraf"
        Me.BtnGraf.Size = New System.Drawing.Size(80, 24)
        Me.BtnGraf.TabIndex = 7
        Me.BtnGraf.Text = "Gráfico"
        '
        'RBtnSem
        '
        Me.RBtnSem.AutoSize = True
        Me.RBtnSem.Location = New System.Drawing.Point(188, 380)
        Me.RBtnSem.Name = "RBtnSem"
        Me.RBtnSem.Size = New System.Drawing.Size(77, 17)
        Me.RBtnSem.TabIndex = 4
        Me.RBtnSem.Text = "Sem falhas"
        '
        'RBtnCom
        '
        Me.RBtnCom.AutoSize = True
        Me.RBtnCom.Location = New System.Drawing.Point(88, 380)
        Me.RBtnCom.Name = "RBtnCom"
        Me.RBtnCom.Size = New System.Drawing.Size(77, 17)
        Me.RBtnCom.TabIndex = 3
        Me.RBtnCom.Text = "Com falhas"
        '
        'RBtnAll
        '
        Me.RBtnAll.AutoSize = True
        Me.RBtnAll.Location = New System.Drawing.Point(8, 380)
        Me.RBtnAll.Name = "RBtnAll"
        Me.RBtnAll.Size = New System.Drawing.Size(55, 17)
        Me.RBtnAll.TabIndex = 2
        Me.RBtnAll.Text = "Todos"
        '
        'frmResulRio
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnSair
        Me.ClientSize = New System.Drawing.Size(632, 405)
        Me.Controls.Add(Me.tchResul)
        Me.Controls.Add(Me.RBtnSem)
        Me.Controls.Add(Me.RBtnCom)
        Me.Controls.Add(Me.RBtnAll)
        Me.Controls.Add(Me.BtnGraf)
        Me.Controls.Add(Me.BtnPlan)
        Me.Controls.Add(Me.FpSpreadResul)
        Me.Controls.Add(Me.BtnSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "Qual_frmResulRio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Resultados do rio"
        CType(Me.FpSpreadResul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResul_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
