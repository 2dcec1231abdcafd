<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClasses
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents sprClasses As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprClasses_Sheet1 As FarPoint.Win.Spread.SheetView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClasses))
        Me.sprClasses = New FarPoint.Win.Spread.FpSpread
        Me.sprClasses_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.botSair = New System.Windows.Forms.Button
        Me.lblObs = New System.Windows.Forms.Label
        CType(Me.sprClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprClasses_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sprClasses
        '
        Me.sprClasses.About = "2.5.2009.2005"
        Me.sprClasses.AccessibleDescription = ""
        Me.sprClasses.EditModeReplace = True
        Me.sprClasses.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprClasses.Location = New System.Drawing.Point(8, 8)
        Me.sprClasses.Name = "sprClasses"
        Me.sprClasses.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprClasses_Sheet1})
        Me.sprClasses.Size = New System.Drawing.Size(584, 244)
        Me.sprClasses.TabIndex = 0
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.sprClasses.TextTipAppearance = TipAppearance1
        Me.sprClasses.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'sprClasses_Sheet1
        '
        '
        'botSair
        '
        Me.botSair.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botSair.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botSair.Location = New System.Drawing.Point(512, 260)
        Me.botSair.Name = "botSair"
        Me.botSair.Size = New System.Drawing.Size(80, 24)
        Me.botSair.TabIndex = 2
        Me.botSair.Text = "Sair"
        '
        'lblObs
        '
        Me.lblObs.AutoSize = True
        Me.lblObs.Location = New System.Drawing.Point(8, 260)
        Me.lblObs.Name = "lblObs"
        Me.lblObs.Size = New System.Drawing.Size(377, 13)
        Me.lblObs.TabIndex = 1
        Me.lblObs.Text = "Obs.: na classe especial deve ser mantida a condição natural do corpo d'água"
        '
        'Qual_frmClasses
        '
        Me.AcceptButton = Me.botSair
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botSair
        Me.ClientSize = New System.Drawing.Size(600, 289)
        Me.Controls.Add(Me.lblObs)
        Me.Controls.Add(Me.botSair)
        Me.Controls.Add(Me.sprClasses)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "Qual_frmClasses"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "CONAMA - Resolução 357 (17/03/2005)"
        CType(Me.sprClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprClasses_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents botSair As System.Windows.Forms.Button
    Friend WithEvents lblObs As System.Windows.Forms.Label
End Class
