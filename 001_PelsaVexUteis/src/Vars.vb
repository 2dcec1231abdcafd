Public Module Vars
    ''' <summary>
    ''' String de conexao ao banco de dados.
    ''' </summary>
    ''' <remarks>
    ''' A propriedade guarda a string de conexao ao banco e nao deve ser acessada
    ''' na inicializacao do programa.
    ''' </remarks>
    <CLSCompliant(False)> _
    Public _StrCon As String = ""
    ''' <summary>
    ''' String de conexao read/write ao banco de dados.
    ''' </summary>
    ''' <remarks>
    ''' A propriedade guarda a string de conexao read/write ao banco e nao deve
    ''' ser acessada na inicializacao do programa.
    ''' </remarks>
    <CLSCompliant(False)> _
    Public _StrConRW As String = ""

    ''' <summary>
    ''' Propriedade para controle do tipo de banco de dados que o sistema esta
    ''' utilizando no momento.
    ''' </summary>
    ''' <remarks>
    ''' Permite alteracao de apenas uma propriedade e inclusao de um novo banco de
    ''' dados para uso no sistema.
    ''' Para que o sistema possa utilizar banco remoto deve-se mudar o valor desta
    ''' propriedade antes de inicializar qualquer formulario.
    ''' Vale  lembrar que para formularios abertos em modo MDI a opcao Me.Show deve
    ''' ser Form.Me.Show(Me)
    ''' </remarks>
    Public BcoLocal As Boolean = False

End Module
