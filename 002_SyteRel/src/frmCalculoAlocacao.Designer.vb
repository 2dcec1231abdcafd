Partial Class frmCalculoAlocacao
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
         components.Dispose()
      End If
      MyBase.Dispose(disposing)
   End Sub
   Public WithEvents LblCalc As System.Windows.Forms.Label

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalculoAlocacao))
      Me.LblCalc = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'LblCalc
      '
      Me.LblCalc.AutoSize = True
      Me.LblCalc.Location = New System.Drawing.Point(12, 12)
      Me.LblCalc.Name = "LblCalc"
      Me.LblCalc.Size = New System.Drawing.Size(42, 13)
      Me.LblCalc.TabIndex = 6
      Me.LblCalc.Text = "LblCalc"
      Me.LblCalc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'Aloca_FrCalculo
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.ClientSize = New System.Drawing.Size(368, 40)
      Me.ControlBox = False
      Me.Controls.Add(Me.LblCalc)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Location = New System.Drawing.Point(80, 100)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "Aloca_FrCalculo"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Andamento do cálculo..."
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub

End Class
