' Process-wide shared state lives here: minimap shapes, constants, the Tk_G settings object, the
' current drawing mode, clicked link and point indices, the database path and OLE DB connection
' string, table names, and Spread cell types reused by grids. Because all of it is module-level,
' every part of the project reads and writes the same instances. Assigning WorkBco is the only
' step here that rebuilds CnxString, so the connection string follows the database path.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType


Namespace Comum
Module Comum_MdVariaveis
    Public MiniShp, MiniShpo As TGIS_Shape 'MiniMap

    Public Const MINIMAP_R_NAME As String = "minimap_rect"
    Public Const MINIMAP_O_NAME As String = "minimap_rect_outline"
    Public Const PlanLargCol As Single = 80
    Public Const VersaoBcoSyteRel As Single = 1.23

    Public Tk_G As New t_Gerais
    Public flagPrecisaSalvar As Boolean = False
    ''' <summary>
    ''' The starting value is NaoDesenha (-1), which lies outside the 1 to 6 range used by the
    ''' drawing modes below.
    ''' </summary>
    Public FlagDesenha As Flag = Flag.NaoDesenha
    Public Dados As DadGlo
    Public LnkClicado As Integer 'Link Clicado no Fluxograma
    Public PtoClicado As Integer 'Ponto clicado no fluxograma
    Public TotDados As Integer

    Public NomeBcoAcqua As String
    ''' <summary>
    ''' Until WorkBco is first assigned, this still holds the raw template with its {0} placeholder.
    ''' </summary>
    Public CnxString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data source={0}"
    Private mWorkBco As String
    ''' <summary>
    ''' The trailing backslash lets a file name be appended directly to the path.
    ''' </summary>
    Public WorkPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\SyteRel\"
    ''' <summary>
    ''' Index 0 holds a filler entry, so the real names sit at 1 to 4, the same numbers Flag gives
    ''' k_No through K_Link.
    ''' </summary>
    Public NomeTabela() As String = {"xxx", "Tk_No", "Tk_Res", "Tk_Dem", "Tk_Link"}

    Public NomeArqTTKGP As String
    Public VarDados() As VariavelDados


    Public LnkResulRio() As t_LnkResulRio
    Public TotLnkResulRio As Integer


    ''' <summary>
    ''' Each cell type is a single instance created at module load, so any grid that assigns one
    ''' refers to the same object.
    ''' </summary>
    Public CellCmbCaracClasse As New ComboBoxCellType
    Public CellCmbDboOdFormulaK2 As New ComboBoxCellType
    Public CellCmbDemLanc As New ComboBoxCellType
    Public CellDateGeral01 As New DateTimeCellType
    Public CellNum01 As New NumberCellType
    Public CellNum02 As New NumberCellType
    Public CellNum03 As New NumberCellType
    Public CellNum04 As New NumberCellType
    Public CellNum05 As New NumberCellType
    Public CellNumGeral01 As New NumberCellType
    Public CellTxtGeral01 As New TextCellType

    ''' <summary>
    ''' AlocaRes to AlocaLnk are set explicitly to 0 to 3. QualRes_CondIni is 4, and the members
    ''' after it count up by one, so QualLnk_Nitro is 13.
    ''' </summary>
    Public Enum DadGlo
        AlocaRes = 0
        AlocaDem = 1
        AlocaPas = 2
        AlocaLnk = 3

        QualRes_CondIni = 4
        QualDem_Lanc
        QualDem_Trat
        QualPas_Lanc
        QualPas_Trat
        QualLnk_Carac
        QualLnk_ColiFosf
        QualLnk_DBOOD
        QualLnk_Algas
        QualLnk_Nitro
    End Enum

    Public Enum Flag
        k_No = 1
        K_Res = 2
        K_Dem = 3
        K_Link = 4
        K_Apaga = 5
        K_Mov = 6
        NaoDesenha = -1
    End Enum

    Public Structure t_LnkResulRio
        Dim Nome As String
        Dim NoFim As Integer
        Dim NoIni As Integer
        Dim Ordem As Integer
        Dim UID As Integer 'UID do link no shp
        Dim ComprCalc As Single
        Dim Qual_Classe As Integer
    End Structure

    Public Structure VariavelDados
        Dim NumElemento As Integer 'Índice da Lista
        Dim NomeElemento As String
    End Structure

    ''' <summary>
    ''' Tk_G holds the single shared instance. The DE fields start at F 0.6, CR 0.9, population 100
    ''' with automatic sizing on, 15000 generations and strategy 3.
    ''' </summary>
    Public Class t_Gerais
        Public ComLabel As Boolean
        Public FlagUsaOFK As Boolean = True

        'Caract
        Public Qual_ConcAlgas As Single
        Public Qual_ConcAmonia As Single
        Public Qual_ConcColi As Single
        Public Qual_ConcDBO As Single
        Public Qual_ConcFosf As Single
        Public Qual_ConcNitra As Single
        Public Qual_ConcNitri As Single
        Public Qual_ConcNitro As Single
        Public Qual_ConcOD As Single
        Public Qual_ConcTDS As Single
        Public Qual_ConcTemp As Single


        Public Qual_CalcAlgas As Boolean
        Public Qual_CalcColi As Boolean
        Public Qual_CalcDBO As Boolean
        Public Qual_CalcFosf As Boolean
        Public Qual_CalcNitro As Boolean
        Public Qual_CalcOD As Boolean
        Public Qual_CalcTDS As Boolean
        Public Qual_CalcVeloc As Boolean


        Public IconSize As Integer
        Public LastNumPto As Integer
        Public TemResulAloca As Boolean

        Public TemResulQual As Boolean
        Public Versao As Single

        'DE
        Public DE_F As Single = 0.6
        Public DE_CR As Single = 0.9
        Public DE_AutoPopSize As Boolean = True
        Public DE_PopSize As Integer = 100
        Public DE_MaxGen As Integer = 15000
        Public DE_Strategy As Integer = 3
        Public DE_RestricoesLinks As Boolean = True

    End Class

    ''' <summary>
    ''' Reading this before any assignment returns Nothing, because mWorkBco has no initial value.
    ''' </summary>
    Public Property WorkBco() As String
        Get
            Return mWorkBco
        End Get
        Set(ByVal Value As String)
            mWorkBco = Value
            ' The connection string is rebuilt from the template on every assignment, so each
            ' new value replaces the previous database.
            CnxString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data source={0}", mWorkBco)
        End Set
    End Property

End Module
End Namespace
