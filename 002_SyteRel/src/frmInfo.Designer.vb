Partial Class frmInfo
    Inherits System.Windows.Forms.Form

    'Substituição de Dispose para limpar a lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificada usando o Windows Form Designer.  
    'Não modifique-a usando o editor de códigos.
    Friend WithEvents ColHead1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LblNomeLayer As System.Windows.Forms.Label
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents ColHead2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LstInfo As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInfo))
        Me.LstInfo = New System.Windows.Forms.ListView
        Me.ColHead1 = New System.Windows.Forms.ColumnHeader
        Me.ColHead2 = New System.Windows.Forms.ColumnHeader
        Me.BtnOk = New System.Windows.Forms.Button
        Me.LblNomeLayer = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LstInfo
        '
        Me.LstInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColHead1, Me.ColHead2})
        Me.LstInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstInfo.GridLines = True
        Me.LstInfo.LabelWrap = False
        Me.LstInfo.Location = New System.Drawing.Point(8, 32)
        Me.LstInfo.Name = "LstInfo"
        Me.LstInfo.Size = New System.Drawing.Size(332, 188)
        Me.LstInfo.TabIndex = 1
        Me.LstInfo.UseCompatibleStateImageBehavior = False
        Me.LstInfo.View = System.Windows.Forms.View.Details
        '
        'ColHead1
        '
        Me.ColHead1.Text = "Campo"
        Me.ColHead1.Width = 135
        '
        'ColHead2
        '
        Me.ColHead2.Text = "Valor"
        Me.ColHead2.Width = 192
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(260, 228)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "Ok"
        '
        'LblNomeLayer
        '
        Me.LblNomeLayer.AutoSize = True
        Me.LblNomeLayer.Location = New System.Drawing.Point(8, 8)
        Me.LblNomeLayer.Name = "LblNomeLayer"
        Me.LblNomeLayer.Size = New System.Drawing.Size(39, 13)
        Me.LblNomeLayer.TabIndex = 2
        Me.LblNomeLayer.Text = "Label1"
        '
        'BaseGis_FrInfo
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnOk
        Me.ClientSize = New System.Drawing.Size(348, 259)
        Me.Controls.Add(Me.LblNomeLayer)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.LstInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "BaseGis_FrInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Informações"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
