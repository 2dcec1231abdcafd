<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTamIco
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

    Friend WithEvents NumUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Pic As System.Windows.Forms.PictureBox
    Friend WithEvents RBotCom As System.Windows.Forms.RadioButton
    Friend WithEvents RBotSem As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTamIco))
        Me.NumUpDown = New System.Windows.Forms.NumericUpDown
        Me.Pic = New System.Windows.Forms.PictureBox
        Me.RBotCom = New System.Windows.Forms.RadioButton
        Me.RBotSem = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BtnCancelar = New System.Windows.Forms.Button
        Me.BtnOk = New System.Windows.Forms.Button
        CType(Me.NumUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'NumUpDown
        '
        Me.NumUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumUpDown.Location = New System.Drawing.Point(48, 24)
        Me.NumUpDown.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDown.Name = "NumUpDown"
        Me.NumUpDown.Size = New System.Drawing.Size(60, 26)
        Me.NumUpDown.TabIndex = 0
        Me.NumUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Pic
        '
        Me.Pic.BackColor = System.Drawing.Color.White
        Me.Pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic.Location = New System.Drawing.Point(116, 24)
        Me.Pic.Name = "Pic"
        Me.Pic.Size = New System.Drawing.Size(25, 25)
        Me.Pic.TabIndex = 7
        Me.Pic.TabStop = False
        '
        'RBotCom
        '
        Me.RBotCom.Checked = True
        Me.RBotCom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotCom.Location = New System.Drawing.Point(12, 20)
        Me.RBotCom.Name = "RBotCom"
        Me.RBotCom.Size = New System.Drawing.Size(80, 16)
        Me.RBotCom.TabIndex = 0
        Me.RBotCom.TabStop = True
        Me.RBotCom.Text = "Com Texto"
        '
        'RBotSem
        '
        Me.RBotSem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotSem.Location = New System.Drawing.Point(12, 40)
        Me.RBotSem.Name = "RBotSem"
        Me.RBotSem.Size = New System.Drawing.Size(80, 16)
        Me.RBotSem.TabIndex = 1
        Me.RBotSem.Text = "Sem Texto"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Pic)
        Me.GroupBox1.Controls.Add(Me.NumUpDown)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(156, 68)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tamanho dos Símbolos"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RBotSem)
        Me.GroupBox2.Controls.Add(Me.RBotCom)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(172, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(96, 68)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Texto"
        '
        'BtnCancelar
        '
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancelar.Location = New System.Drawing.Point(188, 80)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancelar.TabIndex = 5
        Me.BtnCancelar.Text = "Cancelar"
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(100, 80)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 4
        Me.BtnOk.Text = "Ok"
        '
        'frmTamIco
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(275, 111)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BaseGis_FrTamIco"
        Me.Text = "Símbolos da Rede"
        Me.TopMost = True
        CType(Me.NumUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
