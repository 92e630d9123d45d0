Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Xunit

Public Class AppLicenseTests

    <Fact>
    Public Sub Load_RefusesForeignSignatureAndMissingElement()
        Dim expires = "2099-12-31T00:00:00Z"
        Dim signature As String
        ' A newly generated key signs exactly the text Load checks, and the expiry lies far ahead,
        ' so only the key differs and the signature check must fail.
        Using otherKey = RSA.Create(2048)
            signature = Convert.ToBase64String(otherKey.SignData(Encoding.UTF8.GetBytes($"Ann|Plant|{expires}"), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))
        End Using
        Dim signed = Path.GetTempFileName()
        File.WriteAllText(signed, $"<License><LicenseUser>Ann</LicenseUser><Organisation>Plant</Organisation><ExpiresUtc>{expires}</ExpiresUtc><Signature>{signature}</Signature></License>")
        Dim incomplete = Path.GetTempFileName()
        ' The same content without Organisation, so Load must refuse it with the shared
        ' invalid-file message before any signature check.
        File.WriteAllText(incomplete, $"<License><LicenseUser>Ann</LicenseUser><ExpiresUtc>{expires}</ExpiresUtc><Signature>{signature}</Signature></License>")

        ' ThrowsAny accepts the thrown InvalidDataException; the assertions compare only the
        ' message.
        Assert.Equal("The license signature is not valid.", Assert.ThrowsAny(Of Exception)(Function() AppLicense.Load(signed)).Message)
        Assert.Equal("The license file is not valid.", Assert.ThrowsAny(Of Exception)(Function() AppLicense.Load(incomplete)).Message)
    End Sub

End Class
