Imports System.IO
Imports System.Security.Cryptography
Imports CydaRio

<TestFixture>
Public Class Util_Szyfrowanie_Tests

    <Test>
    Public Sub Encrypt_ThenDecrypt_GivesTheTextBack()
        Dim Zaszyfrowany As String = Util_Szyfrowanie.Encrypt("Lokomotywa ET22 / 1234", "haslo")
        Assert.AreNotEqual("Lokomotywa ET22 / 1234", Zaszyfrowany)
        Assert.AreEqual("Lokomotywa ET22 / 1234", Util_Szyfrowanie.Decrypt(Zaszyfrowany, "haslo"))
        Assert.Throws(Of CryptographicException)(Sub() Util_Szyfrowanie.Decrypt(Zaszyfrowany, "inne haslo"))
    End Sub

    <Test>
    Public Sub Podpis_Sprawdz_AcceptsASignedStream_AndThrowsOnATamperedOne()
        Dim rsa As New RSACryptoServiceProvider()
        Dim Dane As Byte() = System.Text.Encoding.UTF8.GetBytes("licencja: 150")
        Dim Podpisany As New MemoryStream()
        Util_Szyfrowanie.Podpis_Wykonaj(New MemoryStream(Dane), Podpisany, rsa)

        Podpisany.Position = 0
        Dim Odczytany As MemoryStream = Util_Szyfrowanie.Podpis_Sprawdz(Podpisany, rsa)
        Assert.AreEqual(Dane, Odczytany.ToArray())

        Dim Zmieniony As Byte() = Podpisany.ToArray()
        Zmieniony(Zmieniony.Length - 1) = Zmieniony(Zmieniony.Length - 1) Xor CByte(1)
        Dim ex = Assert.Throws(Of ApplicationException)(Sub() Util_Szyfrowanie.Podpis_Sprawdz(New MemoryStream(Zmieniony), rsa))
        Assert.AreEqual("The signature of the data is wrong.", ex.Message)
    End Sub

End Class
