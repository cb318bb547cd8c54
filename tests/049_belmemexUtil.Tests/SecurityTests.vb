' Checks the security helpers: AES round trips with random and derived keys, a SimpleAES key kept
' in a key file, and time-limited codes bound to a user, a window and the installation secret in
' LoginTokenKey. It also checks Windows login tokens in the three parts the server splits them
' into, and SOAP envelopes and results. LoginTokenKey is shared, so tests that set it reset it to
' Nothing afterwards.
Imports System.Xml

Public Class SecurityTests

    <Fact>
    Public Sub AesRoundTripAndWrongKey()
        ' Each call with a number alone gives a new key, so a second call below serves as the
        ' wrong key.
        Dim key = AES_Encryption.GenerateEncryptionKey(3)
        Dim secret = AES_Encryption.AES_Encrypt("user;pässword", key)
        Assert.Equal("user;pässword", AES_Encryption.AES_Decrypt(secret, key))
        ' Two encryptions of one text differ (random IV); a derived key is the same on both sides.
        Assert.NotEqual(secret, AES_Encryption.AES_Encrypt("user;pässword", key))
        Assert.Equal(AES_Encryption.GenerateEncryptionKey("2024-01-02 03.04.05", 1), AES_Encryption.GenerateEncryptionKey("2024-01-02 03.04.05", 1))
        ' A wrong key never gives back the plain text (now and then its padding passes and it gives other bytes).
        Assert.NotEqual("user;pässword", AES_Encryption.AES_Decrypt(secret, AES_Encryption.GenerateEncryptionKey(3)))
    End Sub

    <Fact>
    Public Sub SimpleAesKeepsItsKeyInTheFile()
        Dim key_file = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), "simpleaes.key")
        ' The key file sits in a fresh folder. A second SimpleAES on the same path reads the same
        ' key and decrypts; one on another path does not.
        Dim stored = New SimpleAES(key_file).EncryptToString("12345")
        Assert.Equal("12345", New SimpleAES(key_file).DecryptString(stored))
        Assert.NotEqual("12345", New SimpleAES(key_file & ".other").DecryptString(stored))
    End Sub

    <Fact>
    Public Sub TimeKeyHoldsForItsUserAndWindowOnly()
        ' With an empty installation secret, no code is made.
        LoginTokenKey.Value = ""
        Assert.Equal("", TimeKeyClass.TimeKeyGenerate("ann@site.com", 900))
        LoginTokenKey.Value = "installation-secret"
        Try
            Dim now = New DateTime(2024, 5, 1, 12, 0, 0, DateTimeKind.Utc)
            ' The code is made for a mixed-case address but validated with the lower-case one, so
            ' the user comparison ignores case; 899 s into a 900 s window passes, and 901 s does
            ' not.
            Dim code = TimeKeyClass.TimeKeyGenerate("Ann@Site.com", 900, now)
            Assert.True(TimeKeyClass.TimeKeyValidate(code, "ann@site.com", 900, now.AddSeconds(899)))
            Assert.False(TimeKeyClass.TimeKeyValidate(code, "ann@site.com", 900, now.AddSeconds(901)))
            Assert.False(TimeKeyClass.TimeKeyValidate(code, "bob@site.com", 900, now))
            ' A code made to hold longer than the checker allows does not pass.
            Assert.False(TimeKeyClass.TimeKeyValidate(TimeKeyClass.TimeKeyGenerate("ann@site.com", 86400, now), "ann@site.com", 900, now))
            ' Changing the installation secret alone makes the same code fail.
            LoginTokenKey.Value = "another-installation"
            Assert.False(TimeKeyClass.TimeKeyValidate(code, "ann@site.com", 900, now))
        Finally
            LoginTokenKey.Value = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub WindowsLoginTokenIsCheckedAsTheServerSplitsIt()
        LoginTokenKey.Value = "installation-secret"
        Try
            ' The token is three values separated by semicolons; a token made ten minutes back is
            ' refused below.
            Dim parts = intetgratedHash_timeBased.generateWindowsLoginToken("ann").Split(";"c)
            Assert.True(intetgratedHash_timeBased.verifypassword("ann", parts(0), parts(1), parts(2)))
            Assert.False(intetgratedHash_timeBased.verifypassword("bob", parts(0), parts(1), parts(2)))
            Dim old = intetgratedHash_timeBased.generateWindowsLoginToken("ann", DateTime.UtcNow.AddMinutes(-10)).Split(";"c)
            Assert.False(intetgratedHash_timeBased.verifypassword("ann", old(0), old(1), old(2)))
        Finally
            LoginTokenKey.Value = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub SoapEnvelopeCarriesTheCallAndResultIsRead()
        Dim envelope As New XmlDocument
        ' The ampersand must be escaped in the envelope, or LoadXml would fail; InnerText gives it
        ' back raw.
        envelope.LoadXml(clsISOAP.BuildEnvelope("getList", {New KeyValuePair(Of String, String)("xParameterXML", "<a>&</a>")}))
        Assert.Equal("<a>&</a>", envelope.GetElementsByTagName("xParameterXML")(0).InnerText)
        Dim answer As New XmlDocument
        answer.LoadXml("<Envelope><Body><getListResponse><getListResult>&lt;NewDataSet&gt;&lt;t&gt;&lt;c&gt;1&lt;/c&gt;&lt;/t&gt;&lt;/NewDataSet&gt;</getListResult></getListResponse></Body></Envelope>")
        Dim soap As New clsISOAP("")
        ' The result element holds the dataset XML as escaped text. It is taken out by operation
        ' name and loaded as a DataSet.
        Dim ds = soap.faultZoneXMLToDS(soap.soapResultsToXMLString(answer, "getList"), "getList")
        Assert.Equal("1", ds.Tables("t").Rows(0)("c"))
    End Sub

End Class
