Partial Class frmViewLayer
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListLayer As System.Windows.Forms.ListBox
    Friend WithEvents BotOk As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewLayer))
        Me.Label1 = New System.Windows.Forms.Label
        Me.BotOk = New System.Windows.Forms.Button
        Me.ListLayer = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.Location = New System.Drawing.Point(9, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Selecione os layers a serem carregados:"
        '
        'BotOk
        '
        Me.BotOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BotOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BotOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BotOk.Location = New System.Drawing.Point(176, 252)
        Me.BotOk.Name = "BotOk"
        Me.BotOk.Size = New System.Drawing.Size(80, 24)
        Me.BotOk.TabIndex = 2
        Me.BotOk.Text = "Ok"
        '
        'ListLayer
        '
        Me.ListLayer.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListLayer.ItemHeight = 15
        Me.ListLayer.Location = New System.Drawing.Point(9, 30)
        Me.ListLayer.Name = "ListLayer"
        Me.ListLayer.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListLayer.Size = New System.Drawing.Size(248, 214)
        Me.ListLayer.Sorted = True
        Me.ListLayer.TabIndex = 0
        '
        'BaseGis_FrViewLayer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(272, 290)
        Me.Controls.Add(Me.ListLayer)
        Me.Controls.Add(Me.BotOk)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(200, 100)
        Me.Name = "BaseGis_FrViewLayer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layers"
        Me.ResumeLayout(False)

    End Sub

End Class
