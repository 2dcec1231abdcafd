Imports Xunit
Imports PelsaVex.Uteis

''' <summary>
''' Encripta takes the key first and the text second. Each result is checked against the failure
''' text "Erro" and against the input, so a call that just returns its text fails.
''' </summary>
Public Class CriptografiaTests
    <Fact>
    Public Sub Encripta_DecriptaComAMesmaChaveDevolveOTexto()
        Dim Cifrado As String = Encripta("chave123", "Texto secreto")
        Assert.NotEqual("Erro", Cifrado)
        Assert.NotEqual("Texto secreto", Cifrado)
        Assert.Equal("Texto secreto", Decripta("chave123", Cifrado))
        ' A different key of the same length must not give back the text; any other result,
        ' including an error, passes.
        Assert.NotEqual("Texto secreto", Decripta("outra123", Cifrado))
        ' uma chave curta não estraga as chamadas seguintes, e o cifrado de uma chave de 8 bytes fica o mesmo
        Assert.Equal("Erro", Encripta("abc", "x"))
        Assert.Equal(Cifrado, Encripta("chave123", "Texto secreto"))
        ' Pins the exact Base64 output for this key and text, so any change in how Encripta
        ' derives its output breaks this line.
        Assert.Equal("UK10P1tWiiEzeXMZkhrB5A==", Cifrado)
    End Sub

    <Fact>
    Public Sub SenhaMD5eSHA_DevolvemOHashDoTextoUnicode()
        Dim Md5() As Byte = Nothing, Sha() As Byte = Nothing
        ' Both fill the ByRef array and return an empty string on success. The bytes are compared
        ' with MD5 and SHA1 over the UTF-16 "Unicode" encoding, two bytes per character.
        Assert.Equal("", SenhaMD5(Md5, "senha"))
        Assert.Equal("", SenhaSHA(Sha, "senha"))
        Dim Dados() As Byte = System.Text.Encoding.Unicode.GetBytes("senha")
        Assert.Equal(System.Security.Cryptography.MD5.Create().ComputeHash(Dados), Md5)
        Assert.Equal(System.Security.Cryptography.SHA1.Create().ComputeHash(Dados), Sha)
    End Sub
End Class
