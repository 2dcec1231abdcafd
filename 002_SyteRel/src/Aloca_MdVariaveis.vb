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
    ''' <summary>
    ''' Indexed by UID. NoIni and NoFim hold NumPonto values, and NoIni 0 marks an unused UID.
    ''' </summary>
    Public Structure t_DadNlnk
        Dim Nome As String
        Dim NoIni As Integer, NoFim As Integer
        Dim TemResIni As Boolean
        Dim Qref As Double, Qrestr As Double
        Dim Cmax As Double
        Public idEvol As Integer
        Public FORest As Integer
    End Structure

    ''' <summary>
    ''' Indexed by NumPonto. Tipo 0 marks a number not used by any point table.
    ''' </summary>
    Public Structure t_DadNpto
        Dim Nome As String
        Dim Tipo As Integer '1-Passagem, 2-Reservatório, 3-Consumo
        Dim DemPrior As Integer '1-27 (permanece o mesmo a partir do momento em que entra no sistema
        Dim Qnat As Double
        Dim Qreg As Double
        Dim QnatRef As Double 'calculado pela demanda no ponto
        Dim Dem As Double 'demanda total no tempo
        Dim Lanc As Single
        Dim PtoLanc As Integer 'num ponto de lançamento obrigatório
        Public DemFornecida As Double ' Demanda em m3/s
        Public idEvol As Integer
    End Structure

    Public Structure t_VarResulLnk
        Dim VazMin As Double
        Dim VazMax As Double
        Dim VazOtima As Double
        Dim VazPerda As Double
        Dim Custo As Double
        Dim Qref As Double
        Dim Qrestr As Double
    End Structure

    Public Structure t_VarResulPto
        Dim Demanda As Double
        Dim Deficit As Double
        Dim Defic_Perc As Double 'percentual de deficit
        '
        Dim VolIni As Double 'somente para reservatórios
        Dim VolFim As Double 'somente para reservatórios
        Dim VolMeta As Double 'somente para reservatórios
        Dim VolVert As Double 'somente para reservatórios
        '
        Dim VazNat As Double
        Dim VazAflu As Double
        Dim TransfDe As Double
        Dim TransfPara As Double
        Dim Evap As Double 'somente para reservatórios
        Dim VazEflu As Double
        Dim Custo As Double
        Dim Qreg As Double 'somente para reservatórios
    End Structure

    Public DadNlnk() As t_DadNlnk
    Public DadNpto() As t_DadNpto
    Public VarResulLnk() As t_VarResulLnk
    Public VarResulPto() As t_VarResulPto
    '
    Public NumPtoArqDados() As Integer
    Public NumLnkArqDados() As Integer
    ''' <summary>
    ''' Ten times the total network inflow; the capacity of every link not leaving a reservoir.
    ''' </summary>
    Public CmaxLnk As Double
    Public PathExeAloca As String
    Public NomeArqTopo As String
    Public NumPtoSelAloca As Integer
    '
End Module
