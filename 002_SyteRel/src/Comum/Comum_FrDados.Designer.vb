Namespace Comum
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Comum_FrDados
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.sprDados = New FarPoint.Win.Spread.FpSpread
        Me.sprDados_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.botCanc = New System.Windows.Forms.Button
        Me.botOk = New System.Windows.Forms.Button
        CType(Me.sprDados, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprDados_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sprDados
        '
        Me.sprDados.About = "2.5.2009.2005"
        Me.sprDados.AccessibleDescription = "sprDados"
        Me.sprDados.EditModeReplace = True
        Me.sprDados.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.sprDados.Location = New System.Drawing.Point(8, 8)
        Me.sprDados.Name = "sprDados"
        Me.sprDados.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.sprDados.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprDados_Sheet1})
        Me.sprDados.Size = New System.Drawing.Size(580, 284)
        Me.sprDados.TabIndex = 0
        TipAppearance1.BackColor = System.Drawing.Color.Empty
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.Color.Empty
        Me.sprDados.TextTipAppearance = TipAppearance1
        Me.sprDados.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'botCanc
        '
        Me.botCanc.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botCanc.Location = New System.Drawing.Point(514, 300)
        Me.botCanc.Name = "botCanc"
        Me.botCanc.Size = New System.Drawing.Size(75, 23)
        Me.botCanc.TabIndex = 2
        Me.botCanc.Text = "Cancelar"
        Me.botCanc.UseVisualStyleBackColor = False
        '
        'botOk
        '
        Me.botOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.botOk.Location = New System.Drawing.Point(426, 300)
        Me.botOk.Name = "botOk"
        Me.botOk.Size = New System.Drawing.Size(75, 23)
        Me.botOk.TabIndex = 1
        Me.botOk.Text = "Ok"
        Me.botOk.UseVisualStyleBackColor = False
        '
        'Comum_FrDados
        '
        Me.AcceptButton = Me.botOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botCanc
        Me.ClientSize = New System.Drawing.Size(595, 329)
        Me.Controls.Add(Me.botCanc)
        Me.Controls.Add(Me.botOk)
        Me.Controls.Add(Me.sprDados)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "Comum_FrDados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.sprDados, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprDados_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sprDados As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprDados_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents botCanc As System.Windows.Forms.Button
    Friend WithEvents botOk As System.Windows.Forms.Button
End Class
End Namespace
