<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSobre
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
        Me.lblNome = New System.Windows.Forms.Label()
        Me.lblDescricao = New System.Windows.Forms.Label()
        Me.lblVersao = New System.Windows.Forms.Label()
        Me.botOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblNome
        '
        Me.lblNome.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNome.Location = New System.Drawing.Point(12, 16)
        Me.lblNome.Name = "lblNome"
        Me.lblNome.Size = New System.Drawing.Size(316, 26)
        Me.lblNome.TabIndex = 0
        Me.lblNome.Text = "SyteRel"
        Me.lblNome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDescricao
        '
        Me.lblDescricao.Location = New System.Drawing.Point(12, 48)
        Me.lblDescricao.Name = "lblDescricao"
        Me.lblDescricao.Size = New System.Drawing.Size(316, 32)
        Me.lblDescricao.TabIndex = 1
        Me.lblDescricao.Text = "Alocação de água e qualidade da água em redes de fluxo"
        Me.lblDescricao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVersao
        '
        Me.lblVersao.Location = New System.Drawing.Point(12, 84)
        Me.lblVersao.Name = "lblVersao"
        Me.lblVersao.Size = New System.Drawing.Size(316, 20)
        Me.lblVersao.TabIndex = 2
        Me.lblVersao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'botOk
        '
        Me.botOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.botOk.Location = New System.Drawing.Point(130, 116)
        Me.botOk.Name = "botOk"
        Me.botOk.Size = New System.Drawing.Size(80, 24)
        Me.botOk.TabIndex = 3
        Me.botOk.Text = "Ok"
        '
        'frmSobre
        '
        Me.AcceptButton = Me.botOk
        Me.CancelButton = Me.botOk
        Me.ClientSize = New System.Drawing.Size(340, 152)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.lblDescricao)
        Me.Controls.Add(Me.lblVersao)
        Me.Controls.Add(Me.botOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSobre"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sobre o Modelo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents lblDescricao As System.Windows.Forms.Label
    Friend WithEvents lblVersao As System.Windows.Forms.Label
    Friend WithEvents botOk As System.Windows.Forms.Button
End Class
