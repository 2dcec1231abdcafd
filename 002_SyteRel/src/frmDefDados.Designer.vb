<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDefDados
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDefDados))
        Me.tabDadosQ = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.botDadosResQ = New System.Windows.Forms.Button()
        Me.grpEscolheRes = New System.Windows.Forms.GroupBox()
        Me.rbotRes0 = New System.Windows.Forms.RadioButton()
        Me.grpDefResQ = New System.Windows.Forms.GroupBox()
        Me.lstDefResQ = New System.Windows.Forms.ListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.botDadosDemQ = New System.Windows.Forms.Button()
        Me.grpEscolheDem = New System.Windows.Forms.GroupBox()
        Me.rbotDem1 = New System.Windows.Forms.RadioButton()
        Me.rbotDem0 = New System.Windows.Forms.RadioButton()
        Me.grpDefDemQ = New System.Windows.Forms.GroupBox()
        Me.lstDefDemQ = New System.Windows.Forms.ListBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.botDadosPasQ = New System.Windows.Forms.Button()
        Me.grpEscolhePasQ = New System.Windows.Forms.GroupBox()
        Me.rbotPas1Q = New System.Windows.Forms.RadioButton()
        Me.rbotPas0Q = New System.Windows.Forms.RadioButton()
        Me.grpDefPasQ = New System.Windows.Forms.GroupBox()
        Me.lstDefPasQ = New System.Windows.Forms.ListBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.botDadosLnkQ = New System.Windows.Forms.Button()
        Me.grpEscolheLnkQ = New System.Windows.Forms.GroupBox()
        Me.rbotLnk4 = New System.Windows.Forms.RadioButton()
        Me.rbotLnk3 = New System.Windows.Forms.RadioButton()
        Me.rbotLnk2 = New System.Windows.Forms.RadioButton()
        Me.rbotLnk1 = New System.Windows.Forms.RadioButton()
        Me.rbotLnk0 = New System.Windows.Forms.RadioButton()
        Me.grpDefLnkQ = New System.Windows.Forms.GroupBox()
        Me.lstDefLnkQ = New System.Windows.Forms.ListBox()
        Me.botSair = New System.Windows.Forms.Button()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.tabDados = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.botDadosRes = New System.Windows.Forms.Button()
        Me.grpDefRes = New System.Windows.Forms.GroupBox()
        Me.lstDefRes = New System.Windows.Forms.ListBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.botDadosDem = New System.Windows.Forms.Button()
        Me.grpDefDem = New System.Windows.Forms.GroupBox()
        Me.lstDefDem = New System.Windows.Forms.ListBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.botDadosPas = New System.Windows.Forms.Button()
        Me.grpDefPas = New System.Windows.Forms.GroupBox()
        Me.lstDefPas = New System.Windows.Forms.ListBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.botDadosLnk = New System.Windows.Forms.Button()
        Me.grpDefLnk = New System.Windows.Forms.GroupBox()
        Me.lstDefLnk = New System.Windows.Forms.ListBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.tabDadosQ.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.grpEscolheRes.SuspendLayout()
        Me.grpDefResQ.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.grpEscolheDem.SuspendLayout()
        Me.grpDefDemQ.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.grpEscolhePasQ.SuspendLayout()
        Me.grpDefPasQ.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.grpEscolheLnkQ.SuspendLayout()
        Me.grpDefLnkQ.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.tabDados.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.grpDefRes.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.grpDefDem.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.grpDefPas.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.grpDefLnk.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabDadosQ
        '
        Me.tabDadosQ.Controls.Add(Me.TabPage1)
        Me.tabDadosQ.Controls.Add(Me.TabPage2)
        Me.tabDadosQ.Controls.Add(Me.TabPage3)
        Me.tabDadosQ.Controls.Add(Me.TabPage4)
        Me.tabDadosQ.Location = New System.Drawing.Point(6, 6)
        Me.tabDadosQ.Name = "tabDadosQ"
        Me.tabDadosQ.SelectedIndex = 0
        Me.tabDadosQ.Size = New System.Drawing.Size(436, 244)
        Me.tabDadosQ.TabIndex = 0
        Me.tabDadosQ.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.botDadosResQ)
        Me.TabPage1.Controls.Add(Me.grpEscolheRes)
        Me.TabPage1.Controls.Add(Me.grpDefResQ)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(428, 218)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Reservatórios"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'botDadosResQ
        '
        Me.botDadosResQ.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosResQ.Location = New System.Drawing.Point(340, 188)
        Me.botDadosResQ.Name = "botDadosResQ"
        Me.botDadosResQ.Size = New System.Drawing.Size(80, 24)
        Me.botDadosResQ.TabIndex = 2
        Me.botDadosResQ.Text = "Dados"
        Me.botDadosResQ.UseVisualStyleBackColor = False
        '
        'grpEscolheRes
        '
        Me.grpEscolheRes.Controls.Add(Me.rbotRes0)
        Me.grpEscolheRes.Location = New System.Drawing.Point(228, 8)
        Me.grpEscolheRes.Name = "grpEscolheRes"
        Me.grpEscolheRes.Size = New System.Drawing.Size(192, 44)
        Me.grpEscolheRes.TabIndex = 1
        Me.grpEscolheRes.TabStop = False
        Me.grpEscolheRes.Text = "Escolha o dado"
        '
        'rbotRes0
        '
        Me.rbotRes0.AutoSize = True
        Me.rbotRes0.Location = New System.Drawing.Point(12, 20)
        Me.rbotRes0.Name = "rbotRes0"
        Me.rbotRes0.Size = New System.Drawing.Size(99, 17)
        Me.rbotRes0.TabIndex = 0
        Me.rbotRes0.TabStop = True
        Me.rbotRes0.Text = "Condição inicial"
        Me.rbotRes0.UseVisualStyleBackColor = True
        '
        'grpDefResQ
        '
        Me.grpDefResQ.Controls.Add(Me.lstDefResQ)
        Me.grpDefResQ.Location = New System.Drawing.Point(8, 8)
        Me.grpDefResQ.Name = "grpDefResQ"
        Me.grpDefResQ.Size = New System.Drawing.Size(208, 204)
        Me.grpDefResQ.TabIndex = 0
        Me.grpDefResQ.TabStop = False
        Me.grpDefResQ.Text = "Escolha os reservatórios"
        '
        'lstDefResQ
        '
        Me.lstDefResQ.FormattingEnabled = True
        Me.lstDefResQ.Location = New System.Drawing.Point(12, 20)
        Me.lstDefResQ.Name = "lstDefResQ"
        Me.lstDefResQ.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefResQ.Size = New System.Drawing.Size(184, 173)
        Me.lstDefResQ.Sorted = True
        Me.lstDefResQ.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.botDadosDemQ)
        Me.TabPage2.Controls.Add(Me.grpEscolheDem)
        Me.TabPage2.Controls.Add(Me.grpDefDemQ)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(428, 218)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Demandas"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'botDadosDemQ
        '
        Me.botDadosDemQ.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosDemQ.Location = New System.Drawing.Point(340, 188)
        Me.botDadosDemQ.Name = "botDadosDemQ"
        Me.botDadosDemQ.Size = New System.Drawing.Size(80, 24)
        Me.botDadosDemQ.TabIndex = 2
        Me.botDadosDemQ.Text = "Dados"
        Me.botDadosDemQ.UseVisualStyleBackColor = False
        '
        'grpEscolheDem
        '
        Me.grpEscolheDem.Controls.Add(Me.rbotDem1)
        Me.grpEscolheDem.Controls.Add(Me.rbotDem0)
        Me.grpEscolheDem.Location = New System.Drawing.Point(228, 8)
        Me.grpEscolheDem.Name = "grpEscolheDem"
        Me.grpEscolheDem.Size = New System.Drawing.Size(192, 64)
        Me.grpEscolheDem.TabIndex = 1
        Me.grpEscolheDem.TabStop = False
        Me.grpEscolheDem.Text = "Escolha o dado"
        '
        'rbotDem1
        '
        Me.rbotDem1.AutoSize = True
        Me.rbotDem1.Location = New System.Drawing.Point(12, 40)
        Me.rbotDem1.Name = "rbotDem1"
        Me.rbotDem1.Size = New System.Drawing.Size(79, 17)
        Me.rbotDem1.TabIndex = 1
        Me.rbotDem1.TabStop = True
        Me.rbotDem1.Text = "Tratamento"
        Me.rbotDem1.UseVisualStyleBackColor = True
        '
        'rbotDem0
        '
        Me.rbotDem0.AutoSize = True
        Me.rbotDem0.Location = New System.Drawing.Point(12, 20)
        Me.rbotDem0.Name = "rbotDem0"
        Me.rbotDem0.Size = New System.Drawing.Size(84, 17)
        Me.rbotDem0.TabIndex = 0
        Me.rbotDem0.TabStop = True
        Me.rbotDem0.Text = "Lançamento"
        Me.rbotDem0.UseVisualStyleBackColor = True
        '
        'grpDefDemQ
        '
        Me.grpDefDemQ.Controls.Add(Me.lstDefDemQ)
        Me.grpDefDemQ.Location = New System.Drawing.Point(8, 8)
        Me.grpDefDemQ.Name = "grpDefDemQ"
        Me.grpDefDemQ.Size = New System.Drawing.Size(208, 204)
        Me.grpDefDemQ.TabIndex = 0
        Me.grpDefDemQ.TabStop = False
        Me.grpDefDemQ.Text = "Escolha as demandas"
        '
        'lstDefDemQ
        '
        Me.lstDefDemQ.FormattingEnabled = True
        Me.lstDefDemQ.Location = New System.Drawing.Point(12, 20)
        Me.lstDefDemQ.Name = "lstDefDemQ"
        Me.lstDefDemQ.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefDemQ.Size = New System.Drawing.Size(184, 173)
        Me.lstDefDemQ.Sorted = True
        Me.lstDefDemQ.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.botDadosPasQ)
        Me.TabPage3.Controls.Add(Me.grpEscolhePasQ)
        Me.TabPage3.Controls.Add(Me.grpDefPasQ)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(428, 218)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Nós de passagem"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'botDadosPasQ
        '
        Me.botDadosPasQ.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosPasQ.Location = New System.Drawing.Point(340, 188)
        Me.botDadosPasQ.Name = "botDadosPasQ"
        Me.botDadosPasQ.Size = New System.Drawing.Size(80, 24)
        Me.botDadosPasQ.TabIndex = 2
        Me.botDadosPasQ.Text = "Dados"
        Me.botDadosPasQ.UseVisualStyleBackColor = False
        '
        'grpEscolhePasQ
        '
        Me.grpEscolhePasQ.Controls.Add(Me.rbotPas1Q)
        Me.grpEscolhePasQ.Controls.Add(Me.rbotPas0Q)
        Me.grpEscolhePasQ.Location = New System.Drawing.Point(228, 8)
        Me.grpEscolhePasQ.Name = "grpEscolhePasQ"
        Me.grpEscolhePasQ.Size = New System.Drawing.Size(192, 64)
        Me.grpEscolhePasQ.TabIndex = 1
        Me.grpEscolhePasQ.TabStop = False
        Me.grpEscolhePasQ.Text = "Escolha o dado"
        '
        'rbotPas1Q
        '
        Me.rbotPas1Q.AutoSize = True
        Me.rbotPas1Q.Location = New System.Drawing.Point(12, 40)
        Me.rbotPas1Q.Name = "rbotPas1Q"
        Me.rbotPas1Q.Size = New System.Drawing.Size(79, 17)
        Me.rbotPas1Q.TabIndex = 1
        Me.rbotPas1Q.TabStop = True
        Me.rbotPas1Q.Text = "Tratamento"
        Me.rbotPas1Q.UseVisualStyleBackColor = True
        '
        'rbotPas0Q
        '
        Me.rbotPas0Q.AutoSize = True
        Me.rbotPas0Q.Location = New System.Drawing.Point(12, 20)
        Me.rbotPas0Q.Name = "rbotPas0Q"
        Me.rbotPas0Q.Size = New System.Drawing.Size(84, 17)
        Me.rbotPas0Q.TabIndex = 0
        Me.rbotPas0Q.TabStop = True
        Me.rbotPas0Q.Text = "Lançamento"
        Me.rbotPas0Q.UseVisualStyleBackColor = True
        '
        'grpDefPasQ
        '
        Me.grpDefPasQ.Controls.Add(Me.lstDefPasQ)
        Me.grpDefPasQ.Location = New System.Drawing.Point(8, 8)
        Me.grpDefPasQ.Name = "grpDefPasQ"
        Me.grpDefPasQ.Size = New System.Drawing.Size(208, 204)
        Me.grpDefPasQ.TabIndex = 0
        Me.grpDefPasQ.TabStop = False
        Me.grpDefPasQ.Text = "Escolha os nós de passagem"
        '
        'lstDefPasQ
        '
        Me.lstDefPasQ.FormattingEnabled = True
        Me.lstDefPasQ.Location = New System.Drawing.Point(12, 20)
        Me.lstDefPasQ.Name = "lstDefPasQ"
        Me.lstDefPasQ.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefPasQ.Size = New System.Drawing.Size(184, 173)
        Me.lstDefPasQ.Sorted = True
        Me.lstDefPasQ.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.botDadosLnkQ)
        Me.TabPage4.Controls.Add(Me.grpEscolheLnkQ)
        Me.TabPage4.Controls.Add(Me.grpDefLnkQ)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(428, 218)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Links"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'botDadosLnkQ
        '
        Me.botDadosLnkQ.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosLnkQ.Location = New System.Drawing.Point(340, 188)
        Me.botDadosLnkQ.Name = "botDadosLnkQ"
        Me.botDadosLnkQ.Size = New System.Drawing.Size(80, 24)
        Me.botDadosLnkQ.TabIndex = 2
        Me.botDadosLnkQ.Text = "Dados"
        Me.botDadosLnkQ.UseVisualStyleBackColor = False
        '
        'grpEscolheLnkQ
        '
        Me.grpEscolheLnkQ.Controls.Add(Me.rbotLnk4)
        Me.grpEscolheLnkQ.Controls.Add(Me.rbotLnk3)
        Me.grpEscolheLnkQ.Controls.Add(Me.rbotLnk2)
        Me.grpEscolheLnkQ.Controls.Add(Me.rbotLnk1)
        Me.grpEscolheLnkQ.Controls.Add(Me.rbotLnk0)
        Me.grpEscolheLnkQ.Location = New System.Drawing.Point(228, 8)
        Me.grpEscolheLnkQ.Name = "grpEscolheLnkQ"
        Me.grpEscolheLnkQ.Size = New System.Drawing.Size(192, 124)
        Me.grpEscolheLnkQ.TabIndex = 1
        Me.grpEscolheLnkQ.TabStop = False
        Me.grpEscolheLnkQ.Text = "Escolha o dado"
        '
        'rbotLnk4
        '
        Me.rbotLnk4.AutoSize = True
        Me.rbotLnk4.Location = New System.Drawing.Point(12, 100)
        Me.rbotLnk4.Name = "rbotLnk4"
        Me.rbotLnk4.Size = New System.Drawing.Size(73, 17)
        Me.rbotLnk4.TabIndex = 4
        Me.rbotLnk4.TabStop = True
        Me.rbotLnk4.Text = "Nitrogênio"
        Me.rbotLnk4.UseVisualStyleBackColor = True
        '
        'rbotLnk3
        '
        Me.rbotLnk3.AutoSize = True
        Me.rbotLnk3.Location = New System.Drawing.Point(12, 80)
        Me.rbotLnk3.Name = "rbotLnk3"
        Me.rbotLnk3.Size = New System.Drawing.Size(51, 17)
        Me.rbotLnk3.TabIndex = 3
        Me.rbotLnk3.TabStop = True
        Me.rbotLnk3.Text = "Algas"
        Me.rbotLnk3.UseVisualStyleBackColor = True
        '
        'rbotLnk2
        '
        Me.rbotLnk2.AutoSize = True
        Me.rbotLnk2.Location = New System.Drawing.Point(12, 60)
        Me.rbotLnk2.Name = "rbotLnk2"
        Me.rbotLnk2.Size = New System.Drawing.Size(76, 17)
        Me.rbotLnk2.TabIndex = 2
        Me.rbotLnk2.TabStop = True
        Me.rbotLnk2.Text = "DBO e OD"
        Me.rbotLnk2.UseVisualStyleBackColor = True
        '
        'rbotLnk1
        '
        Me.rbotLnk1.AutoSize = True
        Me.rbotLnk1.Location = New System.Drawing.Point(12, 40)
        Me.rbotLnk1.Name = "rbotLnk1"
        Me.rbotLnk1.Size = New System.Drawing.Size(120, 17)
        Me.rbotLnk1.TabIndex = 1
        Me.rbotLnk1.TabStop = True
        Me.rbotLnk1.Text = "Coliformes e Fósforo"
        Me.rbotLnk1.UseVisualStyleBackColor = True
        '
        'rbotLnk0
        '
        Me.rbotLnk0.AutoSize = True
        Me.rbotLnk0.Location = New System.Drawing.Point(12, 20)
        Me.rbotLnk0.Name = "rbotLnk0"
        Me.rbotLnk0.Size = New System.Drawing.Size(96, 17)
        Me.rbotLnk0.TabIndex = 0
        Me.rbotLnk0.TabStop = True
        Me.rbotLnk0.Text = "Características"
        Me.rbotLnk0.UseVisualStyleBackColor = True
        '
        'grpDefLnkQ
        '
        Me.grpDefLnkQ.Controls.Add(Me.lstDefLnkQ)
        Me.grpDefLnkQ.Location = New System.Drawing.Point(8, 8)
        Me.grpDefLnkQ.Name = "grpDefLnkQ"
        Me.grpDefLnkQ.Size = New System.Drawing.Size(208, 204)
        Me.grpDefLnkQ.TabIndex = 0
        Me.grpDefLnkQ.TabStop = False
        Me.grpDefLnkQ.Text = "Escolha os links"
        '
        'lstDefLnkQ
        '
        Me.lstDefLnkQ.FormattingEnabled = True
        Me.lstDefLnkQ.Location = New System.Drawing.Point(12, 20)
        Me.lstDefLnkQ.Name = "lstDefLnkQ"
        Me.lstDefLnkQ.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefLnkQ.Size = New System.Drawing.Size(184, 173)
        Me.lstDefLnkQ.Sorted = True
        Me.lstDefLnkQ.TabIndex = 0
        '
        'botSair
        '
        Me.botSair.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.botSair.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botSair.Location = New System.Drawing.Point(421, 336)
        Me.botSair.Name = "botSair"
        Me.botSair.Size = New System.Drawing.Size(80, 24)
        Me.botSair.TabIndex = 1
        Me.botSair.Text = "Sair"
        Me.botSair.UseVisualStyleBackColor = False
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage9)
        Me.TabControl2.Controls.Add(Me.TabPage10)
        Me.TabControl2.Location = New System.Drawing.Point(12, 12)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(489, 318)
        Me.TabControl2.TabIndex = 3
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.tabDados)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(481, 292)
        Me.TabPage9.TabIndex = 0
        Me.TabPage9.Text = "Outorga"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'tabDados
        '
        Me.tabDados.Controls.Add(Me.TabPage5)
        Me.tabDados.Controls.Add(Me.TabPage6)
        Me.tabDados.Controls.Add(Me.TabPage7)
        Me.tabDados.Controls.Add(Me.TabPage8)
        Me.tabDados.Location = New System.Drawing.Point(6, 6)
        Me.tabDados.Name = "tabDados"
        Me.tabDados.SelectedIndex = 0
        Me.tabDados.Size = New System.Drawing.Size(284, 272)
        Me.tabDados.TabIndex = 1
        Me.tabDados.TabStop = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.botDadosRes)
        Me.TabPage5.Controls.Add(Me.grpDefRes)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(276, 246)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "Reservatórios"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'botDadosRes
        '
        Me.botDadosRes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosRes.Location = New System.Drawing.Point(188, 216)
        Me.botDadosRes.Name = "botDadosRes"
        Me.botDadosRes.Size = New System.Drawing.Size(80, 24)
        Me.botDadosRes.TabIndex = 1
        Me.botDadosRes.Text = "Dados"
        Me.botDadosRes.UseVisualStyleBackColor = False
        '
        'grpDefRes
        '
        Me.grpDefRes.Controls.Add(Me.lstDefRes)
        Me.grpDefRes.Location = New System.Drawing.Point(8, 8)
        Me.grpDefRes.Name = "grpDefRes"
        Me.grpDefRes.Size = New System.Drawing.Size(260, 204)
        Me.grpDefRes.TabIndex = 0
        Me.grpDefRes.TabStop = False
        Me.grpDefRes.Text = "Escolha os reservatórios"
        '
        'lstDefRes
        '
        Me.lstDefRes.FormattingEnabled = True
        Me.lstDefRes.Location = New System.Drawing.Point(12, 20)
        Me.lstDefRes.Name = "lstDefRes"
        Me.lstDefRes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefRes.Size = New System.Drawing.Size(236, 173)
        Me.lstDefRes.Sorted = True
        Me.lstDefRes.TabIndex = 0
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.botDadosDem)
        Me.TabPage6.Controls.Add(Me.grpDefDem)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(276, 246)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "Demandas"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'botDadosDem
        '
        Me.botDadosDem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosDem.Location = New System.Drawing.Point(188, 216)
        Me.botDadosDem.Name = "botDadosDem"
        Me.botDadosDem.Size = New System.Drawing.Size(80, 24)
        Me.botDadosDem.TabIndex = 1
        Me.botDadosDem.Text = "Dados"
        Me.botDadosDem.UseVisualStyleBackColor = False
        '
        'grpDefDem
        '
        Me.grpDefDem.Controls.Add(Me.lstDefDem)
        Me.grpDefDem.Location = New System.Drawing.Point(8, 8)
        Me.grpDefDem.Name = "grpDefDem"
        Me.grpDefDem.Size = New System.Drawing.Size(260, 204)
        Me.grpDefDem.TabIndex = 0
        Me.grpDefDem.TabStop = False
        Me.grpDefDem.Text = "Escolha as demandas"
        '
        'lstDefDem
        '
        Me.lstDefDem.FormattingEnabled = True
        Me.lstDefDem.Location = New System.Drawing.Point(12, 20)
        Me.lstDefDem.Name = "lstDefDem"
        Me.lstDefDem.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefDem.Size = New System.Drawing.Size(236, 173)
        Me.lstDefDem.Sorted = True
        Me.lstDefDem.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.botDadosPas)
        Me.TabPage7.Controls.Add(Me.grpDefPas)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(276, 246)
        Me.TabPage7.TabIndex = 2
        Me.TabPage7.Text = "Nós de passagem"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'botDadosPas
        '
        Me.botDadosPas.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosPas.Location = New System.Drawing.Point(188, 216)
        Me.botDadosPas.Name = "botDadosPas"
        Me.botDadosPas.Size = New System.Drawing.Size(80, 24)
        Me.botDadosPas.TabIndex = 1
        Me.botDadosPas.Text = "Dados"
        Me.botDadosPas.UseVisualStyleBackColor = False
        '
        'grpDefPas
        '
        Me.grpDefPas.Controls.Add(Me.lstDefPas)
        Me.grpDefPas.Location = New System.Drawing.Point(8, 8)
        Me.grpDefPas.Name = "grpDefPas"
        Me.grpDefPas.Size = New System.Drawing.Size(260, 204)
        Me.grpDefPas.TabIndex = 0
        Me.grpDefPas.TabStop = False
        Me.grpDefPas.Text = "Escolha os nós de passagem"
        '
        'lstDefPas
        '
        Me.lstDefPas.FormattingEnabled = True
        Me.lstDefPas.Location = New System.Drawing.Point(12, 20)
        Me.lstDefPas.Name = "lstDefPas"
        Me.lstDefPas.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefPas.Size = New System.Drawing.Size(236, 173)
        Me.lstDefPas.Sorted = True
        Me.lstDefPas.TabIndex = 0
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.botDadosLnk)
        Me.TabPage8.Controls.Add(Me.grpDefLnk)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(276, 246)
        Me.TabPage8.TabIndex = 3
        Me.TabPage8.Text = "Links"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'botDadosLnk
        '
        Me.botDadosLnk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.botDadosLnk.Location = New System.Drawing.Point(188, 216)
        Me.botDadosLnk.Name = "botDadosLnk"
        Me.botDadosLnk.Size = New System.Drawing.Size(80, 24)
        Me.botDadosLnk.TabIndex = 1
        Me.botDadosLnk.Text = "Dados"
        Me.botDadosLnk.UseVisualStyleBackColor = False
        '
        'grpDefLnk
        '
        Me.grpDefLnk.Controls.Add(Me.lstDefLnk)
        Me.grpDefLnk.Location = New System.Drawing.Point(8, 8)
        Me.grpDefLnk.Name = "grpDefLnk"
        Me.grpDefLnk.Size = New System.Drawing.Size(260, 204)
        Me.grpDefLnk.TabIndex = 0
        Me.grpDefLnk.TabStop = False
        Me.grpDefLnk.Text = "Escolha os links"
        '
        'lstDefLnk
        '
        Me.lstDefLnk.FormattingEnabled = True
        Me.lstDefLnk.Location = New System.Drawing.Point(12, 20)
        Me.lstDefLnk.Name = "lstDefLnk"
        Me.lstDefLnk.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDefLnk.Size = New System.Drawing.Size(236, 173)
        Me.lstDefLnk.Sorted = True
        Me.lstDefLnk.TabIndex = 0
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.tabDadosQ)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(481, 292)
        Me.TabPage10.TabIndex = 1
        Me.TabPage10.Text = "Qualidade"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'frmDefDados
        '
        Me.AcceptButton = Me.botSair
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.botSair
        Me.ClientSize = New System.Drawing.Size(515, 371)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.botSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(80, 100)
        Me.Name = "frmDefDados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Elementos / dados existentes"
        Me.tabDadosQ.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.grpEscolheRes.ResumeLayout(False)
        Me.grpEscolheRes.PerformLayout()
        Me.grpDefResQ.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.grpEscolheDem.ResumeLayout(False)
        Me.grpEscolheDem.PerformLayout()
        Me.grpDefDemQ.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.grpEscolhePasQ.ResumeLayout(False)
        Me.grpEscolhePasQ.PerformLayout()
        Me.grpDefPasQ.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.grpEscolheLnkQ.ResumeLayout(False)
        Me.grpEscolheLnkQ.PerformLayout()
        Me.grpDefLnkQ.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.tabDados.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.grpDefRes.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.grpDefDem.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.grpDefPas.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.grpDefLnk.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabDadosQ As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosResQ As System.Windows.Forms.Button
    Friend WithEvents grpEscolheRes As System.Windows.Forms.GroupBox
    Friend WithEvents grpDefResQ As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefResQ As System.Windows.Forms.ListBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosDemQ As System.Windows.Forms.Button
    Friend WithEvents grpEscolheDem As System.Windows.Forms.GroupBox
    Friend WithEvents grpDefDemQ As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefDemQ As System.Windows.Forms.ListBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosPasQ As System.Windows.Forms.Button
    Friend WithEvents grpEscolhePasQ As System.Windows.Forms.GroupBox
    Friend WithEvents grpDefPasQ As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefPasQ As System.Windows.Forms.ListBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosLnkQ As System.Windows.Forms.Button
    Friend WithEvents grpEscolheLnkQ As System.Windows.Forms.GroupBox
    Friend WithEvents grpDefLnkQ As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefLnkQ As System.Windows.Forms.ListBox
    Friend WithEvents botSair As System.Windows.Forms.Button
    Friend WithEvents rbotRes0 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotDem1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotDem0 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotPas0Q As System.Windows.Forms.RadioButton
    Friend WithEvents rbotLnk0 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotLnk1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotPas1Q As System.Windows.Forms.RadioButton
    Friend WithEvents rbotLnk4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotLnk3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbotLnk2 As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents tabDados As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosRes As System.Windows.Forms.Button
    Friend WithEvents grpDefRes As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefRes As System.Windows.Forms.ListBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosDem As System.Windows.Forms.Button
    Friend WithEvents grpDefDem As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefDem As System.Windows.Forms.ListBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosPas As System.Windows.Forms.Button
    Friend WithEvents grpDefPas As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefPas As System.Windows.Forms.ListBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents botDadosLnk As System.Windows.Forms.Button
    Friend WithEvents grpDefLnk As System.Windows.Forms.GroupBox
    Friend WithEvents lstDefLnk As System.Windows.Forms.ListBox

End Class
