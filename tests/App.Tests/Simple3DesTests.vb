''' <summary>
''' Checks that a string encrypted by Simple3Des comes back unchanged when decrypted by a second
''' instance built with the same key, and that decrypting fails on other input.
''' </summary>
Public Class Simple3DesTests

    <Fact>
    Public Sub DecryptDataDevuelveLoCifrado()
        Dim cifrador As New Simple3Des("<clave-cifrado>")
        Dim cifrado As String = cifrador.EncryptData("Visor2026")

        Assert.NotEqual("Visor2026", cifrado)
        Assert.Equal("Visor2026", New Simple3Des("<clave-cifrado>").DecryptData(cifrado))
    End Sub

    <Fact>
    Public Sub DecryptDataFallaConTextoAjeno()
        Dim descifrador As New Simple3Des("<clave-cifrado>")

        Assert.ThrowsAny(Of Exception)(Function() descifrador.DecryptData("esto no es base64"))
        ' Text encrypted under a different key must throw rather than decrypt.
        Assert.ThrowsAny(Of Exception)(Function() descifrador.DecryptData(New Simple3Des("otra clave").EncryptData("J000000000")))
    End Sub

End Class
