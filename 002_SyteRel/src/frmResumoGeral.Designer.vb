<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResumoGeral
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents FpSpreadResulResum As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FpSpreadResulResum_Sheet1 As FarPoint.Win.Spread.SheetView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResumoGeral))
        Me.BtnOk = New System.Windows.Forms.Button
        Me.FpSpreadResulResum = New FarPoint.Win.Spread.FpSpread
        Me.FpSpreadResulResum_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.FpSpreadResulResum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadResulResum_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(393, 243)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.Text = "Fechar"
        '
        'FpSpreadResulResum
        '
        Me.FpSpreadResulResum.About = "2.5.2009.2005"
        Me.FpSpreadResulResum.AccessibleDescription = ""
        Me.FpSpreadResulResum.EditModeReplace = True
        Me.FpSpreadResulResum.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.FpSpreadResulResum.Location = New System.Drawing.Point(12, 32)
        Me.FpSpreadResulResum.Name = "FpSpreadResulResum"
        Me.FpSpreadResulResum.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadResulResum_Sheet1})
        Me.FpSpreadResulResum.Size = New System.Drawing.Size(461, 205)
        Me.FpSpreadResulResum.TabIndex = 1
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadResulResum.TextTipAppearance = TipAppearance1
        Me.FpSpreadResulResum.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'FpSpreadResulResum_Sheet1
        '
        Me.FpSpreadResulResum_Sheet1.Models = CType(resources.GetObject("FpSpreadResulResum_Sheet1.Models"), FarPoint.Win.Spread.SheetView.DocumentModels)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(311, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Resumo dos resultados da Simulação"
        '
        'frmResumoGeral
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnOk
        Me.ClientSize = New System.Drawing.Size(480, 278)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FpSpreadResulResum)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmResumoGeral"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Resumo Resultados"
        CType(Me.FpSpreadResulResum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadResulResum_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
