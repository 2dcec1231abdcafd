Imports System.Windows.Forms
Imports System.Drawing

Public Class ControlArrays

    ''' <summary>
    ''' Classe que permite criar e manipular objetos Label durante
    ''' a execução do programa
    ''' </summary>
    ''' <remarks>
    ''' Neste primeiro momento nao permite acesso de leitura e escrita as
    ''' propriedade dos Labels, os dados devem ser manipulados pela propria
    ''' instancia de Label que é retornada pelo metodo AddNewLabel.
    ''' O manipulador deve ser criado como um array de ArrayDeLabels que deve ser
    ''' instanciado como um objeto do programador:
    ''' Dim MeuLbl(i) as new ArrayDeLabels(Me)
    ''' Onde Me indica o modo Forms ao qual a label sera adicionada.
    ''' </remarks>
    Public Class ArrayDeLabels
        Inherits System.Collections.CollectionBase

        ' Variavel containner
        ' Ela guarda a referencia para o formulario
        Private ReadOnly Fr As Form

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Label
            Get
                Return CType(List.Item(Index), Label)
            End Get
        End Property

        Public Sub New(ByVal F As Form)
            Fr = F
        End Sub

        ''' <summary>
        ''' Permite a criacao de um novo objeto Label
        ''' </summary>
        ''' <param name="Tg">Se necessario o programador pode enviar uma TAG para identificar a nova label</param>
        ''' <returns>Retorna uma instancia ao objeto Label criado</returns>
        ''' <remarks>A nova instancia é criada com AutoSize = True</remarks>
        Public Function AddNewLabel(Optional ByVal Tg As Object = Nothing) As Label
            Dim Lbl As New Label

            List.Add(Lbl)
            Fr.Controls.Add(Lbl)

            With Lbl
                .BringToFront()
                .AutoSize = True
                .Tag = Tg
            End With

            Return Lbl
        End Function

        ''' <summary>
        ''' Permite remover um objeto Label existente
        ''' </summary>
        ''' <param name="Lbl">Objeto _Label_ a ser removido do Formulario</param>
        ''' <remarks>Label deve estar adicionada a ColecaoDeLabels para removeção</remarks>
        Public Sub RemoveLbl(ByVal Lbl As Label)
            Try
                List.Remove(Lbl)
                Fr.Controls.Remove(Lbl)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Remove todas os objetos Label existentes na coleção ColeçãoDeLabels
        ''' </summary>
        ''' <remarks>Apenas itens inclusos na coleção serão removidos</remarks>
        Public Sub RemoveTodosLbl()
            Try
                ' Todas as Labels adicionadas em tempo de codigo serao removidas
                ' na saida da tela
                While (List.Count > 0)
                    Dim Lbl As Label = CType(List.Item(0), Label)
                    List.Remove(Lbl)
                    Me.Fr.Controls.Remove(Lbl)
                    Lbl.Dispose()
                End While
            Catch ex As Exception
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Classe que permite criar e manipular objetos PictureBox durante
    ''' a execução do programa
    ''' </summary>
    ''' <remarks>
    ''' A classe remove da visão a nova criação, deve ser manualmente tornada
    ''' visível quando assim for necessaŕio.
    ''' Neste primeiro momento nao permite acesso de leitura e escrita as
    ''' propriedade dos pics, os dados devem ser manipulados pela propria
    ''' instancia de pic que é retornada pelo metodo AddNewPic.
    ''' O manipulador deve ser criado como um array de ArrayDePic que deve ser
    ''' instanciado como um objeto do programador:
    ''' Dim MeuPic(i) as new ArrayDePic(Me)
    ''' Onde Me indica o modo Forms ao qual a pic será adicionada.
    ''' </remarks>
    Public Class ArrayDePics
        Inherits System.Collections.CollectionBase

        ' Variavel containner
        ' Ela guarda a referencia para o formulario
        Private ReadOnly Fr As Form

        Default Public ReadOnly Property Item(ByVal Index As Integer) As PictureBox
            Get
                Return CType(List.Item(Index), PictureBox)
            End Get
        End Property

        Public Sub New(ByVal F As Form)
            Fr = F
        End Sub

        ''' <summary>
        ''' Permite a criacao de um novo objeto Pic
        ''' </summary>
        ''' <param name="Tg">Se necessario o programador pode enviar uma TAG para identificar a novo Pic</param>
        ''' <returns>Retorna uma instancia ao objeto Pic criado</returns>
        ''' <remarks>A nova instancia é criada com a propriedade visible = false e novo controle é removido da visão.</remarks>
        Public Function AddNewPic(Optional ByVal Tg As Object = Nothing) As PictureBox
            Dim Pic As New PictureBox
            With Pic
                .Visible = False
                .Width = 0
                .Height = 0
            End With

            List.Add(Pic)
            Fr.Controls.Add(Pic)

            With Pic
                .Tag = Tg
                .BringToFront()
            End With

            Return Pic
        End Function

        ''' <summary>
        ''' Permite remover um objeto Pic existente
        ''' </summary>
        ''' <param name="Pic">Objeto _PictureBox_ a ser removido do Formulario</param>
        ''' <remarks>Pic deve estar incluso na colecao inicial para que seja removido.</remarks>
        Public Sub RemovePic(ByVal Pic As PictureBox)
            Try
                List.Remove(Pic)
                Fr.Controls.Remove(Pic)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Remove todas os objetos Pic existentes na coleção visível
        ''' </summary>
        ''' <remarks>Apenas itens adicionados para coleção serão removidos.</remarks>
        Public Sub RemoveTodasPic()
            Try
                ' Todas as Pics adicionadas em tempo de codigo pela construcao serão
                ' removidas na saida da tela
                While (List.Count > 0)
                    Dim Pic As PictureBox = CType(List.Item(0), PictureBox)
                    List.Remove(Pic)
                    Me.Fr.Controls.Remove(Pic)
                    Pic.Dispose()
                End While
            Catch ex As Exception
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Classe que permite criar e manipular objetos CheckBox durante
    ''' a execução do programa
    ''' </summary>
    Public Class ArrayDeCheckBox
        Inherits System.Collections.CollectionBase

        ' Variavel containner
        ' Ela guarda a referencia para o GroupBox
        Dim Gr As New GroupBox

        Default Public ReadOnly Property Item(ByVal Index As Integer) As CheckBox
            Get
                Return CType(List.Item(Index), CheckBox)
            End Get
        End Property

        Public Sub New(ByVal Grp As GroupBox)
            Gr = Grp
        End Sub

        ''' <summary>
        ''' Permite a criacao de um novo objeto CheckBox
        ''' </summary>
        ''' <param name="Tg">Informa a coluna que o controle corresponde.</param>
        ''' <param name="Texto">Permite definir o texto corresponde ao controle.</param>
        ''' <returns>Retorna uma instancia ao objeto CheckBox criado</returns>
        ''' <remarks>A nova instancia é criada marcada e posicionada abaixo das anteriores.</remarks>
        Public Function AddNewChk(ByVal Tg As Integer, ByVal Texto As String) As CheckBox

            Dim Chk As New CheckBox
            List.Add(Chk)
            Gr.Controls.Add(Chk)

            With Chk
                .Checked = True
                .CheckState = CheckState.Checked
                .Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                .Location = New System.Drawing.Point(8, 14 + 24 * (List.Count - 1))
                .Size = New System.Drawing.Size(116, 20)
                .Text = Texto
                .Tag = Tg
            End With

            Return Chk

        End Function

    End Class

End Class
