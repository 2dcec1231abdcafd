Public Module Aloca_MdVariaveis

    ''' <summary>
    ''' Fixed names, so every run reads and writes the same work files. The extensions match
    ''' ExtDados and ExtResul.
    ''' </summary>
    Public Const ArqTmpDados As String = "TesteMls.mls"
    Public Const ArqTmpResul As String = "TesteOut.out"
    Public Const ArqTmpErro As String = "ExecErro.xxx"
    Public Const ArqTmpFimCalc As String = "FimCalc.out"
    Public Const ExtDados As String = ".mls"
    Public Const ExtResul As String = ".out"
    ''' <summary>
    ''' File name only, with no folder part.
    ''' </summary>
    Public Const NomeExeFortranAloca As String = "NetFlowV5.exe"
    Public NomeArqTopo As String

    Public CmaxLnk As Double
    'Dados de arquivo de dados do modelo aloca em fortran
    Public NumLnkArqDados() As Integer
    Public NumPtoArqDados() As Integer

    'variaveis de estruturas para o aloca
    Public DadNlnk() As t_DadNlnk
    Public DadNpto() As t_DadNpto
    Public VarResulLnk() As t_VarResulLnk
    Public VarResulPto() As t_VarResulPto


    'x**********************************************************************
    ' Variaveis dos links
    'x**********************************************************************
    Public Structure t_VarResulLnk
        Public Custo As Double
        Public Qref As Double
        Public Qrestr As Double
        Public VazMax As Double
        Public VazMin As Double
        Public VazOtima As Double
        Public VazPerda As Double
    End Structure


    'x**********************************************************************
    ' Variaveis dos pontos
    'x**********************************************************************
    Public Structure t_VarResulPto
        Public Custo As Double
        Public Deficit As Double
        Public Demanda As Double
        Public Evap As Double
        Public Qreg As Double
        Public TransfDe As Double
        Public TransfPara As Double
        Public VazAflu As Double  ' vazao do afluente do lago
        Public VazEflu As Double  ' vazao efluente
        Public VazNat As Double
        Public VolFim As Double
        Public VolIni As Double
        Public VolMeta As Double
        Public VolVert As Double
    End Structure

    '*****************************************************************
    ' Nos-ponto
    '*****************************************************************
    Public Structure t_DadNpto
        Public Dem As Double ' Percentual da Demanda
        Public Qnat As Double
        Public QnatRef As Double
        Public Qreg As Double
        Public DemPrior As Integer
        Public PtoLanc As Integer
        Public Tipo As Integer
        Public Lanc As Single
        Public Nome As String
        Public DemFornecida As Double ' Demanda em m3/s
        Public idEvol As Integer

    End Structure
    '*****************************************************************
    ' Nos-link
    '*****************************************************************
    Public Structure t_DadNlnk
        ''' <summary>
        ''' After a ReDim, new elements start as False, zero and Nothing for Nome, so a freshly
        ''' resized array holds blank links.
        ''' </summary>
        Public TemResIni As Boolean
        Public Cmax As Double
        Public idEvol As Integer
        Public Qref As Double
        Public Qrestr As Double
        Public NoFim As Integer
        Public NoIni As Integer
        Public Nome As String
        Public FORest As Integer

    End Structure
    Public PathExeAloca As String

End Module
