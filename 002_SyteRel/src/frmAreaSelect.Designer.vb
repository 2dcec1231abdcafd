<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAreaSelect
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboFei As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents RBotFora As System.Windows.Forms.RadioButton
    Friend WithEvents RBotDentro As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BotOk As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAreaSelect))
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboFei = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.RBotFora = New System.Windows.Forms.RadioButton
        Me.RBotDentro = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.BotOk = New System.Windows.Forms.Button
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(162, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Selecionar os elementos do layer"
        '
        'ComboFei
        '
        Me.ComboFei.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFei.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboFei.Location = New System.Drawing.Point(12, 28)
        Me.ComboFei.Name = "ComboFei"
        Me.ComboFei.Size = New System.Drawing.Size(232, 21)
        Me.ComboFei.TabIndex = 5
        Me.ComboFei.Tag = "Fixo"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RBotFora)
        Me.GroupBox5.Controls.Add(Me.RBotDentro)
        Me.GroupBox5.Location = New System.Drawing.Point(80, 56)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(72, 52)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        '
        'RBotFora
        '
        Me.RBotFora.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotFora.ForeColor = System.Drawing.Color.Navy
        Me.RBotFora.Location = New System.Drawing.Point(4, 28)
        Me.RBotFora.Name = "RBotFora"
        Me.RBotFora.Size = New System.Drawing.Size(48, 20)
        Me.RBotFora.TabIndex = 1
        Me.RBotFora.Text = "fora"
        Me.RBotFora.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RBotDentro
        '
        Me.RBotDentro.Checked = True
        Me.RBotDentro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBotDentro.ForeColor = System.Drawing.Color.Navy
        Me.RBotDentro.Location = New System.Drawing.Point(4, 8)
        Me.RBotDentro.Name = "RBotDentro"
        Me.RBotDentro.Size = New System.Drawing.Size(64, 20)
        Me.RBotDentro.TabIndex = 0
        Me.RBotDentro.TabStop = True
        Me.RBotDentro.Text = "dentro"
        Me.RBotDentro.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "que estão"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(156, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "da Área Limite"
        '
        'BotOk
        '
        Me.BotOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BotOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BotOk.Location = New System.Drawing.Point(164, 112)
        Me.BotOk.Name = "BotOk"
        Me.BotOk.Size = New System.Drawing.Size(80, 24)
        Me.BotOk.TabIndex = 10
        Me.BotOk.Text = "Ok"
        '
        'frmAreaSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(256, 146)
        Me.Controls.Add(Me.BotOk)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboFei)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAreaSelect"
        Me.Text = "Seleção de Elementos"
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
