<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLocaliza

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

    Friend WithEvents ColHead1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Colhead2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LblElem As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LblAguarde As System.Windows.Forms.Label
    Friend WithEvents LstInfo As System.Windows.Forms.ListView
    Friend WithEvents CmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents CmbElem As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLoca As System.Windows.Forms.Button
    Friend WithEvents CmbAtrib As System.Windows.Forms.ComboBox
    Friend WithEvents LblLayer As System.Windows.Forms.Label
    Friend WithEvents LblAtrib As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLocaliza))
        Me.LstInfo = New System.Windows.Forms.ListView
        Me.ColHead1 = New System.Windows.Forms.ColumnHeader
        Me.Colhead2 = New System.Windows.Forms.ColumnHeader
        Me.CmbLay = New System.Windows.Forms.ComboBox
        Me.CmbElem = New System.Windows.Forms.ComboBox
        Me.BtnLoca = New System.Windows.Forms.Button
        Me.CmbAtrib = New System.Windows.Forms.ComboBox
        Me.LblLayer = New System.Windows.Forms.Label
        Me.LblAtrib = New System.Windows.Forms.Label
        Me.LblElem = New System.Windows.Forms.Label
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.LblAguarde = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LstInfo
        '
        Me.LstInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColHead1, Me.Colhead2})
        Me.LstInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstInfo.GridLines = True
        Me.LstInfo.LabelWrap = False
        Me.LstInfo.Location = New System.Drawing.Point(8, 92)
        Me.LstInfo.Name = "LstInfo"
        Me.LstInfo.Size = New System.Drawing.Size(332, 188)
        Me.LstInfo.TabIndex = 3
        Me.LstInfo.UseCompatibleStateImageBehavior = False
        Me.LstInfo.View = System.Windows.Forms.View.Details
        '
        'ColHead1
        '
        Me.ColHead1.Text = "Campo"
        Me.ColHead1.Width = 135
        '
        'Colhead2
        '
        Me.Colhead2.Text = "Valor"
        Me.Colhead2.Width = 192
        '
        'CmbLay
        '
        Me.CmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLay.Location = New System.Drawing.Point(180, 8)
        Me.CmbLay.Name = "CmbLay"
        Me.CmbLay.Size = New System.Drawing.Size(160, 21)
        Me.CmbLay.TabIndex = 0
        '
        'CmbElem
        '
        Me.CmbElem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbElem.DropDownWidth = 160
        Me.CmbElem.Location = New System.Drawing.Point(180, 64)
        Me.CmbElem.Name = "CmbElem"
        Me.CmbElem.Size = New System.Drawing.Size(160, 21)
        Me.CmbElem.TabIndex = 2
        '
        'BtnLoca
        '
        Me.BtnLoca.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnLoca.Location = New System.Drawing.Point(260, 312)
        Me.BtnLoca.Name = "BtnLoca"
        Me.BtnLoca.Size = New System.Drawing.Size(80, 24)
        Me.BtnLoca.TabIndex = 4
        Me.BtnLoca.Text = "Localiza"
        '
        'CmbAtrib
        '
        Me.CmbAtrib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAtrib.Location = New System.Drawing.Point(180, 36)
        Me.CmbAtrib.Name = "CmbAtrib"
        Me.CmbAtrib.Size = New System.Drawing.Size(160, 21)
        Me.CmbAtrib.TabIndex = 1
        '
        'LblLayer
        '
        Me.LblLayer.AutoSize = True
        Me.LblLayer.Location = New System.Drawing.Point(8, 12)
        Me.LblLayer.Name = "LblLayer"
        Me.LblLayer.Size = New System.Drawing.Size(90, 13)
        Me.LblLayer.TabIndex = 5
        Me.LblLayer.Text = "Escolha um layer:"
        '
        'LblAtrib
        '
        Me.LblAtrib.AutoSize = True
        Me.LblAtrib.Location = New System.Drawing.Point(8, 40)
        Me.LblAtrib.Name = "LblAtrib"
        Me.LblAtrib.Size = New System.Drawing.Size(103, 13)
        Me.LblAtrib.TabIndex = 6
        Me.LblAtrib.Text = "Escolha um atributo:"
        '
        'LblElem
        '
        Me.LblElem.AutoSize = True
        Me.LblElem.Location = New System.Drawing.Point(8, 68)
        Me.LblElem.Name = "LblElem"
        Me.LblElem.Size = New System.Drawing.Size(111, 13)
        Me.LblElem.TabIndex = 7
        Me.LblElem.Text = "Escolha um elemento:"
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(68, 288)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(272, 16)
        Me.PBar.TabIndex = 9
        Me.PBar.Visible = False
        '
        'LblAguarde
        '
        Me.LblAguarde.AutoSize = True
        Me.LblAguarde.Location = New System.Drawing.Point(8, 288)
        Me.LblAguarde.Name = "LblAguarde"
        Me.LblAguarde.Size = New System.Drawing.Size(56, 13)
        Me.LblAguarde.TabIndex = 8
        Me.LblAguarde.Text = "Aguarde..."
        Me.LblAguarde.Visible = False
        '
        'frmLocaliza
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(347, 342)
        Me.Controls.Add(Me.BtnLoca)
        Me.Controls.Add(Me.LblAguarde)
        Me.Controls.Add(Me.LblElem)
        Me.Controls.Add(Me.LblAtrib)
        Me.Controls.Add(Me.LblLayer)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.CmbAtrib)
        Me.Controls.Add(Me.LstInfo)
        Me.Controls.Add(Me.CmbLay)
        Me.Controls.Add(Me.CmbElem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(20, 100)
        Me.Name = "BaseGis_FrLocaliza"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Localiza Elemento"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub 'InitializeComponent

End Class
