''' <summary>
''' M1 and M2 are declared without bounds and stay Nothing until ReDim; index them only after that.
''' </summary>
Public Module Qual_modVariaveis
    ' -----------------------------------------------------------------------
    ' Qual_modVariaveis
    ' -----------------------------------------------------------------------
    ' Este modulo contem as variaveis usadas do programa Qual
    ' -----------------------------------------------------------------------

    Public M1(,) As Integer   ' Matriz de visibilidade global
    Public M2(,) As Integer   ' Matriz de visibilidade local

End Module
