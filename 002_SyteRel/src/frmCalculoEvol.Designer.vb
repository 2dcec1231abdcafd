Partial Class frmCalculoEvol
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalculoEvol))
      Me.LblCalc = New System.Windows.Forms.Label
      Me.pgBar = New System.Windows.Forms.ProgressBar
      Me.lblProgresso = New System.Windows.Forms.Label
      Me.lblConstraints = New System.Windows.Forms.Label
      Me.botParar = New System.Windows.Forms.Button
      Me.SuspendLayout()
      '
      'LblCalc
      '
      Me.LblCalc.AutoSize = True
      Me.LblCalc.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LblCalc.Location = New System.Drawing.Point(12, 9)
      Me.LblCalc.Name = "LblCalc"
      Me.LblCalc.Size = New System.Drawing.Size(48, 13)
      Me.LblCalc.TabIndex = 6
      Me.LblCalc.Text = "LblCalc"
      Me.LblCalc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'pgBar
      '
      Me.pgBar.Location = New System.Drawing.Point(12, 88)
      Me.pgBar.Name = "pgBar"
      Me.pgBar.Size = New System.Drawing.Size(406, 43)
      Me.pgBar.TabIndex = 7
      '
      'lblProgresso
      '
      Me.lblProgresso.AutoSize = True
      Me.lblProgresso.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblProgresso.Location = New System.Drawing.Point(12, 35)
      Me.lblProgresso.Name = "lblProgresso"
      Me.lblProgresso.Size = New System.Drawing.Size(55, 13)
      Me.lblProgresso.TabIndex = 8
      Me.lblProgresso.Text = "Geração"
      '
      'lblConstraints
      '
      Me.lblConstraints.AutoSize = True
      Me.lblConstraints.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblConstraints.Location = New System.Drawing.Point(12, 61)
      Me.lblConstraints.Name = "lblConstraints"
      Me.lblConstraints.Size = New System.Drawing.Size(60, 13)
      Me.lblConstraints.TabIndex = 10
      Me.lblConstraints.Text = "REstrição"
      '
      'botParar
      '
      Me.botParar.Location = New System.Drawing.Point(343, 140)
      Me.botParar.Name = "botParar"
      Me.botParar.Size = New System.Drawing.Size(75, 23)
      Me.botParar.TabIndex = 11
      Me.botParar.Text = "Parar"
      '
      'frmCalculoEvol
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.ClientSize = New System.Drawing.Size(428, 173)
      Me.ControlBox = False
      Me.Controls.Add(Me.botParar)
      Me.Controls.Add(Me.lblConstraints)
      Me.Controls.Add(Me.lblProgresso)
      Me.Controls.Add(Me.pgBar)
      Me.Controls.Add(Me.LblCalc)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Location = New System.Drawing.Point(80, 100)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmCalculoEvol"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Otimizando ..."
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub

    Public WithEvents pgBar As System.Windows.Forms.ProgressBar
    Public WithEvents lblProgresso As System.Windows.Forms.Label
    Public WithEvents lblConstraints As System.Windows.Forms.Label
    Public WithEvents LblCalc As System.Windows.Forms.Label
    Public WithEvents botParar As System.Windows.Forms.Button
End Class
