<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSomatoria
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSomatoria))
        Me.BtnCancela = New System.Windows.Forms.Button
        Me.BtnOk = New System.Windows.Forms.Button
        Me.LblAtrib = New System.Windows.Forms.Label
        Me.CmbValor = New System.Windows.Forms.ComboBox
        Me.LblLay = New System.Windows.Forms.Label
        Me.CmbLay = New System.Windows.Forms.ComboBox
        Me.lblId = New System.Windows.Forms.Label
        Me.CmbId = New System.Windows.Forms.ComboBox
        Me.LstInfo = New System.Windows.Forms.ListView
        Me.ColId = New System.Windows.Forms.ColumnHeader
        Me.ColValor = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlSomatoria = New System.Windows.Forms.Panel
        Me.lblValorSomatoria = New System.Windows.Forms.Label
        Me.botCopy = New System.Windows.Forms.Button
        Me.pnlSomatoria.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCancela
        '
        Me.BtnCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCancela.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancela.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancela.Location = New System.Drawing.Point(321, 224)
        Me.BtnCancela.Name = "BtnCancela"
        Me.BtnCancela.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancela.TabIndex = 4
        Me.BtnCancela.Text = "Cancela"
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(187, 224)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 3
        Me.BtnOk.Text = "Processa"
        '
        'LblAtrib
        '
        Me.LblAtrib.AutoSize = True
        Me.LblAtrib.Location = New System.Drawing.Point(7, 120)
        Me.LblAtrib.Name = "LblAtrib"
        Me.LblAtrib.Size = New System.Drawing.Size(158, 13)
        Me.LblAtrib.TabIndex = 6
        Me.LblAtrib.Text = "Escolha o atributo a ser somado"
        '
        'CmbValor
        '
        Me.CmbValor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValor.Enabled = False
        Me.CmbValor.Location = New System.Drawing.Point(10, 136)
        Me.CmbValor.Name = "CmbValor"
        Me.CmbValor.Size = New System.Drawing.Size(160, 21)
        Me.CmbValor.TabIndex = 1
        '
        'LblLay
        '
        Me.LblLay.AutoSize = True
        Me.LblLay.Location = New System.Drawing.Point(8, 12)
        Me.LblLay.Name = "LblLay"
        Me.LblLay.Size = New System.Drawing.Size(91, 13)
        Me.LblLay.TabIndex = 5
        Me.LblLay.Text = "Escolha um Layer"
        '
        'CmbLay
        '
        Me.CmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLay.Location = New System.Drawing.Point(11, 28)
        Me.CmbLay.Name = "CmbLay"
        Me.CmbLay.Size = New System.Drawing.Size(160, 21)
        Me.CmbLay.TabIndex = 0
        '
        'lblId
        '
        Me.lblId.AutoSize = True
        Me.lblId.Location = New System.Drawing.Point(9, 62)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(117, 13)
        Me.lblId.TabIndex = 8
        Me.lblId.Text = "Escolha a identificação"
        '
        'CmbId
        '
        Me.CmbId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbId.Enabled = False
        Me.CmbId.Location = New System.Drawing.Point(12, 81)
        Me.CmbId.Name = "CmbId"
        Me.CmbId.Size = New System.Drawing.Size(160, 21)
        Me.CmbId.TabIndex = 7
        '
        'LstInfo
        '
        Me.LstInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColId, Me.ColValor})
        Me.LstInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstInfo.GridLines = True
        Me.LstInfo.LabelWrap = False
        Me.LstInfo.Location = New System.Drawing.Point(188, 12)
        Me.LstInfo.Name = "LstInfo"
        Me.LstInfo.Size = New System.Drawing.Size(216, 206)
        Me.LstInfo.TabIndex = 9
        Me.LstInfo.UseCompatibleStateImageBehavior = False
        Me.LstInfo.View = System.Windows.Forms.View.Details
        '
        'ColId
        '
        Me.ColId.Text = "Identificação"
        Me.ColId.Width = 114
        '
        'ColValor
        '
        Me.ColValor.Text = "Valor"
        Me.ColValor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColValor.Width = 95
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(34, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 20)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Somatória"
        '
        'pnlSomatoria
        '
        Me.pnlSomatoria.BackColor = System.Drawing.Color.White
        Me.pnlSomatoria.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSomatoria.Controls.Add(Me.lblValorSomatoria)
        Me.pnlSomatoria.Controls.Add(Me.Label1)
        Me.pnlSomatoria.Location = New System.Drawing.Point(11, 172)
        Me.pnlSomatoria.Name = "pnlSomatoria"
        Me.pnlSomatoria.Size = New System.Drawing.Size(159, 46)
        Me.pnlSomatoria.TabIndex = 11
        '
        'lblValorSomatoria
        '
        Me.lblValorSomatoria.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblValorSomatoria.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorSomatoria.ForeColor = System.Drawing.Color.Navy
        Me.lblValorSomatoria.Location = New System.Drawing.Point(0, 24)
        Me.lblValorSomatoria.Name = "lblValorSomatoria"
        Me.lblValorSomatoria.Size = New System.Drawing.Size(157, 20)
        Me.lblValorSomatoria.TabIndex = 11
        Me.lblValorSomatoria.Text = "1278,56"
        Me.lblValorSomatoria.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'botCopy
        '
        Me.botCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.botCopy.Image = CType(resources.GetObject("botCopy.Image"), System.Drawing.Image)
        Me.botCopy.Location = New System.Drawing.Point(11, 224)
        Me.botCopy.Name = "botCopy"
        Me.botCopy.Size = New System.Drawing.Size(80, 24)
        Me.botCopy.TabIndex = 12
        Me.botCopy.Text = "Copia"
        Me.botCopy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.botCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.botCopy.UseVisualStyleBackColor = True
        '
        'frmSomatoria
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.BtnCancela
        Me.ClientSize = New System.Drawing.Size(415, 260)
        Me.Controls.Add(Me.botCopy)
        Me.Controls.Add(Me.pnlSomatoria)
        Me.Controls.Add(Me.LstInfo)
        Me.Controls.Add(Me.lblId)
        Me.Controls.Add(Me.CmbId)
        Me.Controls.Add(Me.LblAtrib)
        Me.Controls.Add(Me.CmbValor)
        Me.Controls.Add(Me.LblLay)
        Me.Controls.Add(Me.CmbLay)
        Me.Controls.Add(Me.BtnCancela)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmSomatoria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Área Limite - Somatória"
        Me.pnlSomatoria.ResumeLayout(False)
        Me.pnlSomatoria.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnCancela As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents LblAtrib As System.Windows.Forms.Label
    Friend WithEvents CmbValor As System.Windows.Forms.ComboBox
    Friend WithEvents LblLay As System.Windows.Forms.Label
    Friend WithEvents CmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents CmbId As System.Windows.Forms.ComboBox
    Friend WithEvents LstInfo As System.Windows.Forms.ListView
    Friend WithEvents ColId As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColValor As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlSomatoria As System.Windows.Forms.Panel
    Friend WithEvents lblValorSomatoria As System.Windows.Forms.Label
    Friend WithEvents botCopy As System.Windows.Forms.Button
End Class
