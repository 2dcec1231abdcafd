''' <summary>
''' Checks a string against inclusive length bounds; Nothing passes only when PodeNulo is True, and
''' otherwise fails.
''' </summary>
Public Class Validacao

    Public Shared Function ValidarTxt(ByVal Texto As String, ByVal TamanhoMinimo As Int32, ByVal TamanhoMaximo As Int32, ByVal PodeNulo As Boolean) As Boolean
        'Validar o tipo Texto
        If PodeNulo And Texto Is Nothing Then
            Return True
        ElseIf PodeNulo = False And Texto Is Nothing Then
            Return False
        End If

        If Texto IsNot Nothing Then
            ' Both limits are inclusive: with 3 and 10, "abc" passes and an 11-character string
            ' fails.
            If Texto.Length >= TamanhoMinimo AndAlso Texto.Length <= TamanhoMaximo Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If


    End Function


End Class
