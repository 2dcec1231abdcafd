''' <summary>
''' Module that holds program-wide state and constants: zoom and conversion factors, pointer codes,
''' naming prefixes, menu colours, the signed-in area and user-group names, user-table settings and
''' the database folder paths. Its Sub New acts as the module's shared constructor and runs once,
''' before any member is first used. It sets PathBancos to a Bcos folder beside the executable, and
''' PathBancosLocalApp to a Bcos folder under the user's roaming application-data folder.
''' </summary>
Public Module BaseGis_MdVariaveis
    Public ZoomBase As Double
    Public FatorConvDemGrupos As Single

    Public Const Titulo As String = "SyteRel - v. "
    Public Enum Pointer
        Selecao = 5
        Informacao = 13
        Area = 32
    End Enum

#Region " Constantes "
    Public Const StrDIALECT As String = "MSJET"
    Public Const PrefixGrpUsu As String = "Grp_Usu"
    Public Const PrefixArea As String = "Ar_Lmt"
    Public Const BcoVazio As String = "BcoVazioTk.OutLSDB"
    Public Const AreiaClaro As String = "#F6F5ED"
    Public Const AzulMenu As String = "#316AC5"
    Public Const AzulMenuClaro As String = "#DEEFFD"
#End Region

#Region " Autenticação "
    Public NomeArea As String
    Public NomeGrpUsu As String
    Public DefUsu As New DefUsuarios
    Public Class DefUsuarios
        Public NumCampos As Integer
        Public NomeAtrib As String
        Public NomeLay As String
        Public NomeTab As String
        Public QualUnidade As Integer
    End Class
#End Region


    Public Class t_TabelaLayer
        Public NomeTabela As String
        Public NomeLayer As String
    End Class

    ''' <summary>
    ''' FromArgb with three components gives a fully opaque colour with red 64, green 202 and blue
    ''' 164.
    ''' </summary>
    Public CorArea As Color = Color.FromArgb(CType(64, Byte), CType(202, Byte), CType(164, Byte))

    Public PathBancos, PathBancosLocalApp As String
    Sub New()
        Dim F As New IO.FileInfo(Application.ExecutablePath)
        PathBancos = F.DirectoryName & "\Bcos\"
        PathBancosLocalApp = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Bcos\"
    End Sub

    ''' <summary>
    ''' Entry 0 is "xxx", so the four named layers sit at indexes 1 to 4.
    ''' </summary>
    Public NomeLayer() As String = New String() {"xxx", "Acqua_No", "Acqua_Res", "Acqua_Dem", "Acq_Link"}

End Module
