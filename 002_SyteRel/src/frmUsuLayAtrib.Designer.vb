<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUsuLayAtrib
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUsuLayAtrib))
        Me.BtnCancelar = New System.Windows.Forms.Button
        Me.BtnOk = New System.Windows.Forms.Button
        Me.LblLay = New System.Windows.Forms.Label
        Me.CmbLay = New System.Windows.Forms.ComboBox
        Me.LblAtrib = New System.Windows.Forms.Label
        Me.CmbAtrib = New System.Windows.Forms.ComboBox
        Me.LblUnid = New System.Windows.Forms.Label
        Me.CmbUnid = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'BtnCancelar
        '
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancelar.Location = New System.Drawing.Point(260, 96)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancelar.TabIndex = 4
        Me.BtnCancelar.Text = "Cancelar"
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(172, 96)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 3
        Me.BtnOk.Text = "Ok"
        '
        'LblLay
        '
        Me.LblLay.AutoSize = True
        Me.LblLay.Location = New System.Drawing.Point(8, 12)
        Me.LblLay.Name = "LblLay"
        Me.LblLay.Size = New System.Drawing.Size(137, 13)
        Me.LblLay.TabIndex = 5
        Me.LblLay.Text = "Defina o layer dos usuários:"
        '
        'CmbLay
        '
        Me.CmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLay.Location = New System.Drawing.Point(180, 8)
        Me.CmbLay.Name = "CmbLay"
        Me.CmbLay.Size = New System.Drawing.Size(160, 21)
        Me.CmbLay.TabIndex = 0
        '
        'LblAtrib
        '
        Me.LblAtrib.AutoSize = True
        Me.LblAtrib.Location = New System.Drawing.Point(8, 40)
        Me.LblAtrib.Name = "LblAtrib"
        Me.LblAtrib.Size = New System.Drawing.Size(160, 13)
        Me.LblAtrib.TabIndex = 6
        Me.LblAtrib.Text = "Defina o atributo das demandas:"
        '
        'CmbAtrib
        '
        Me.CmbAtrib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAtrib.Location = New System.Drawing.Point(180, 36)
        Me.CmbAtrib.Name = "CmbAtrib"
        Me.CmbAtrib.Size = New System.Drawing.Size(160, 21)
        Me.CmbAtrib.TabIndex = 1
        '
        'LblUnid
        '
        Me.LblUnid.AutoSize = True
        Me.LblUnid.Location = New System.Drawing.Point(8, 68)
        Me.LblUnid.Name = "LblUnid"
        Me.LblUnid.Size = New System.Drawing.Size(148, 13)
        Me.LblUnid.TabIndex = 7
        Me.LblUnid.Text = "Defina a unidade das vazões:"
        '
        'CmbUnid
        '
        Me.CmbUnid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbUnid.Location = New System.Drawing.Point(180, 64)
        Me.CmbUnid.Name = "CmbUnid"
        Me.CmbUnid.Size = New System.Drawing.Size(160, 21)
        Me.CmbUnid.TabIndex = 2
        '
        'frmUsuLayAtrib
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.BtnCancelar
        Me.ClientSize = New System.Drawing.Size(350, 130)
        Me.Controls.Add(Me.LblUnid)
        Me.Controls.Add(Me.CmbUnid)
        Me.Controls.Add(Me.LblAtrib)
        Me.Controls.Add(Me.CmbAtrib)
        Me.Controls.Add(Me.LblLay)
        Me.Controls.Add(Me.CmbLay)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "BaseGis_FrUsuLayAtrib"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layer e atributo dos Usuários"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents LblLay As System.Windows.Forms.Label
    Friend WithEvents CmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents LblAtrib As System.Windows.Forms.Label
    Friend WithEvents CmbAtrib As System.Windows.Forms.ComboBox
    Friend WithEvents LblUnid As System.Windows.Forms.Label
    Friend WithEvents CmbUnid As System.Windows.Forms.ComboBox
End Class
