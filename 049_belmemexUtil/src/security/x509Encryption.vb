Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

Namespace belmemex.util

    ''' <summary>
    ''' RSA work with one X.509 certificate: encrypting short texts (the AES session key, user
    ''' name and password of the web-services log-in) with its public key, decrypting with its
    ''' private key, and signing a request XML with it. The shared members find certificates in
    ''' the Windows certificate store or in a file, as the connection file (mcegold.dbc, table
    ''' local_security) names them.
    ''' </summary>
    Public Class x509Encryption

        Private ReadOnly _certificate As X509Certificate2

        Public Sub New(ByVal certificate As X509Certificate2)
            If certificate Is Nothing Then Throw New ArgumentNullException("certificate")
            _certificate = certificate
        End Sub

        Public ReadOnly Property Certificate As X509Certificate2
            Get
                Return _certificate
            End Get
        End Property

        ''' <summary>The text encrypted with the certificate's public key (OAEP), as Base64.</summary>
        Public Function Encrypt(ByVal plain_text As String) As String
            Dim rsa = DirectCast(_certificate.PublicKey.Key, RSACryptoServiceProvider)
            Return Convert.ToBase64String(rsa.Encrypt(Encoding.UTF8.GetBytes(If(plain_text, "")), True))
        End Function

        ''' <summary>A text Encrypt made for this certificate, decrypted with its private key.</summary>
        Public Function Decrypt(ByVal encrypted_text As String) As String
            If Not _certificate.HasPrivateKey Then Throw New CryptographicException("The certificate has no private key.")
            Dim rsa = DirectCast(_certificate.PrivateKey, RSACryptoServiceProvider)
            Return Encoding.UTF8.GetString(rsa.Decrypt(Convert.FromBase64String(If(encrypted_text, "")), True))
        End Function

        ''' <summary>
        ''' Signs the whole document with the private key (enveloped signature, appended to the
        ''' root element); the certificate goes with it in KeyInfo so the receiver can check it.
        ''' </summary>
        Public Sub signXML(ByVal document As XmlDocument)
            If Not _certificate.HasPrivateKey Then Throw New CryptographicException("The certificate has no private key.")
            Dim signed As New SignedXml(document)
            signed.SigningKey = _certificate.PrivateKey
            Dim reference As New Reference("")
            reference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
            signed.AddReference(reference)
            Dim info As New KeyInfo()
            info.AddClause(New KeyInfoX509Data(_certificate))
            signed.KeyInfo = info
            signed.ComputeSignature()
            document.DocumentElement.AppendChild(document.ImportNode(signed.GetXml(), True))
        End Sub

        ''' <summary>True when the document carries a valid signature of this certificate.</summary>
        Public Function verifyXML(ByVal document As XmlDocument) As Boolean
            Dim signatures = document.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
            If signatures.Count = 0 Then Return False
            Dim signed As New SignedXml(document)
            signed.LoadXml(DirectCast(signatures(0), XmlElement))
            Return signed.CheckSignature(_certificate, True)
        End Function

        ''' <summary>
        ''' The certificate a signed document carries (the server's, in its testConnection answer).
        ''' Nothing when the document has no signature; an exception when the signature does not
        ''' match the document.
        ''' </summary>
        Public Shared Function getCertificateFromSignedXML(ByVal document As XmlDocument) As X509Certificate2
            Dim signatures = document.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
            If signatures.Count = 0 Then Return Nothing
            Dim signed As New SignedXml(document)
            signed.LoadXml(DirectCast(signatures(0), XmlElement))
            For Each clause In signed.KeyInfo
                Dim data = TryCast(clause, KeyInfoX509Data)
                If data IsNot Nothing AndAlso data.Certificates IsNot Nothing AndAlso data.Certificates.Count > 0 Then
                    Dim cert = New X509Certificate2(DirectCast(data.Certificates(0), X509Certificate))
                    If Not signed.CheckSignature(cert, True) Then Throw New CryptographicException("The signature of the document is not valid.")
                    Return cert
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>A certificate with the subject from the personal store, current user first, then local machine.</summary>
        Public Shared Function GetX509Certificate(ByVal subject As String) As X509Certificate2
            Dim message As String = ""
            Dim found = GetX509Certificate(subject, 4, 0, message)
            If found Is Nothing Then found = GetX509Certificate(subject, 4, 1, message)
            Return found
        End Function

        ''' <summary>
        ''' A certificate with the subject from a store. The indexes are those the connection file
        ''' keeps: store name 0 Address Book, 1 Auth Root, 2 Certificate Authority, 3 Disallowed,
        ''' 4 My, 5 Root, 6 Trusted People, 7 Trusted Publisher; store location 0 current user,
        ''' 1 local machine. Nothing, with the reason added to message, when none is found.
        ''' </summary>
        Public Shared Function GetX509Certificate(ByVal subject As String, ByVal store_name_index As Integer, ByVal store_location_index As Integer, ByRef message As String) As X509Certificate2
            Try
                Dim store As New X509Store(CType(store_name_index + 1, StoreName), CType(store_location_index + 1, StoreLocation))
                store.Open(OpenFlags.ReadOnly Or OpenFlags.OpenExistingOnly)
                Try
                    For Each cert As X509Certificate2 In store.Certificates
                        If String.Equals(cert.Subject, subject, StringComparison.OrdinalIgnoreCase) OrElse
                           String.Equals(cert.GetNameInfo(X509NameType.SimpleName, False), subject, StringComparison.OrdinalIgnoreCase) Then
                            message &= "Found " & cert.Subject & Environment.NewLine
                            Return cert
                        End If
                    Next
                Finally
                    store.Close()
                End Try
                message &= "No certificate with subject " & subject & " in the store." & Environment.NewLine
            Catch ex As Exception
                message &= ex.Message & Environment.NewLine
            End Try
            Return Nothing
        End Function

        ''' <summary>A certificate file without password (for callers that cannot leave out a ByRef argument).</summary>
        Public Shared Function GetX509CertificateFromFilePath(ByVal file_path As String) As X509Certificate2
            Return GetX509CertificateFromFilePath(file_path, "", "")
        End Function

        ''' <summary>
        ''' A certificate from a file (.cer for a public key, .pfx/.p12 with its password for a
        ''' private one). Nothing, with the reason in message, when it cannot be read; a wrong
        ''' password gives "The certificate password is not correct."
        ''' </summary>
        Public Shared Function GetX509CertificateFromFilePath(ByVal file_path As String, Optional ByVal password As String = "", Optional ByRef message As String = "") As X509Certificate2
            Try
                message = ""
                If Not IO.File.Exists(file_path) Then
                    message = "The certificate file " & file_path & " does not exist."
                    Return Nothing
                End If
                If String.IsNullOrEmpty(password) Then Return New X509Certificate2(file_path)
                Return New X509Certificate2(file_path, password, X509KeyStorageFlags.Exportable Or X509KeyStorageFlags.PersistKeySet)
            Catch ex As CryptographicException
                If ex.Message.IndexOf("password", StringComparison.OrdinalIgnoreCase) >= 0 OrElse String.IsNullOrEmpty(password) Then
                    message = "The certificate password is not correct. " & ex.Message
                Else
                    message = ex.Message
                End If
            Catch ex As Exception
                message = ex.Message
            End Try
            Return Nothing
        End Function

    End Class

End Namespace
