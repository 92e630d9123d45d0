Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Read-only once built; Load is the only way to get an instance, because the constructor is
''' private.
''' </summary>
Public Class AppLicense

    ' RSA 2048 public key (SubjectPublicKeyInfo) that license signatures are checked against.
    Private Const PublicKey As String =
        "MIIBIjANBgkqhkiG9w0BAQEFAAOCAQ8AMIIBCgKCAQEArXzc1W5tXIsTpKCIffAfqWSUQ8KbPstvwY8kdV7XsSXJh1qYgJNHMc+KTYSHYNjpjH3vH3wfY+5yyLMXZjSYvRMjsg5XQtr8DSkYjEp2zeZfRliBNjFJkDoCcFnF0Y7zhiQ1TRS3o3wHdc6BmmL//HZQAcywbG4EWeHtWYwkd/d8p06GPAmi0BVzBz6yJt9swvfZASh3W1bQRduqyKLMefBDAHGG1OJy3TvQVI++rRTCMc3fUmyvu3e2dFkWIu3vw1zUM6wINPNFskgF69Pl6Dxh4ALo3sPHE0JLJl9IMm2t6aXpBc5rIcvjAmfOcdRwUBuXzxnJAyN0gKe+uW8H4QIDAQAB"

    Public ReadOnly Property LicenseUser As String
    Public ReadOnly Property Organisation As String
    Public ReadOnly Property ExpiresUtc As Date

    Private Sub New(ByVal licenseUser As String, ByVal organisation As String, ByVal expiresUtc As Date)
        Me.LicenseUser = licenseUser
        Me.Organisation = organisation
        Me.ExpiresUtc = expiresUtc
    End Sub

    ''' <summary>
    ''' Accepts the license only when its signature of LicenseUser|Organisation|ExpiresUtc, as
    ''' written in the file, is valid under PublicKey and it has not expired; otherwise throws
    ''' with a message for the user.
    ''' </summary>
    Public Shared Function Load(ByVal path As String) As AppLicense
        ' Malformed XML, a missing element, an unreadable date and bad Base64 all throw this same
        ' message.
        Const InvalidFile As String = "The license file is not valid."
        Dim licenseUser, organisation, expiresText, signatureText As String

        Try
            ' A missing element gives Nothing through ?. instead of throwing; only XmlException
            ' becomes the shared message, so other failures, such as a missing file, pass through
            ' unchanged.
            Dim root = XDocument.Load(path).Root
            licenseUser = root.Element("LicenseUser")?.Value
            organisation = root.Element("Organisation")?.Value
            expiresText = root.Element("ExpiresUtc")?.Value
            signatureText = root.Element("Signature")?.Value
        Catch ex As System.Xml.XmlException
            Throw New InvalidDataException(InvalidFile)
        End Try

        Dim expires As Date
        If licenseUser Is Nothing OrElse organisation Is Nothing OrElse signatureText Is Nothing OrElse
           Not Date.TryParse(expiresText, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, expires) Then
            Throw New InvalidDataException(InvalidFile)
        End If

        Dim signature As Byte()
        Try
            signature = Convert.FromBase64String(signatureText)
        Catch ex As FormatException
            Throw New InvalidDataException(InvalidFile)
        End Try

        Using rsa = Security.Cryptography.RSA.Create()
            rsa.ImportSubjectPublicKeyInfo(Convert.FromBase64String(PublicKey), Nothing)
            ' The signed text uses the date exactly as written, not the parsed value, so rewriting
            ' ExpiresUtc in another format breaks the signature even when it names the same
            ' moment.
            Dim data = Encoding.UTF8.GetBytes($"{licenseUser}|{organisation}|{expiresText}")
            ' SHA-256 with PKCS#1 v1.5 padding; a signature made with any other key fails here.
            If Not rsa.VerifyData(data, signature, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1) Then
                Throw New InvalidDataException("The license signature is not valid.")
            End If
        End Using

        ' This is checked only after the signature, so an expired file with a foreign signature
        ' reports the bad signature, not the expiry.
        If expires <= Date.UtcNow Then
            Throw New InvalidDataException($"The license expired on {expires:dd-MMM-yyyy}.")
        End If

        Return New AppLicense(licenseUser, organisation, expires)
    End Function

End Class
