Partial Class frmDelLayer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListLayer As System.Windows.Forms.ListBox
    Friend WithEvents BotApaga As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDelLayer))
        Me.Label1 = New System.Windows.Forms.Label
        Me.BotApaga = New System.Windows.Forms.Button
        Me.ListLayer = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Selecione os layers a serem excluídos"
        '
        'BotApaga
        '
        Me.BotApaga.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BotApaga.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BotApaga.Location = New System.Drawing.Point(164, 204)
        Me.BotApaga.Name = "BotApaga"
        Me.BotApaga.Size = New System.Drawing.Size(80, 24)
        Me.BotApaga.TabIndex = 2
        Me.BotApaga.Text = "Exclui"
        '
        'ListLayer
        '
        Me.ListLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListLayer.ItemHeight = 15
        Me.ListLayer.Location = New System.Drawing.Point(12, 28)
        Me.ListLayer.Name = "ListLayer"
        Me.ListLayer.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListLayer.Size = New System.Drawing.Size(232, 169)
        Me.ListLayer.TabIndex = 0
        '
        'frmDelLayer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(254, 236)
        Me.Controls.Add(Me.ListLayer)
        Me.Controls.Add(Me.BotApaga)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(200, 100)
        Me.Name = "BaseGis_FrDelLayer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layers"
        Me.ResumeLayout(False)

    End Sub

End Class
