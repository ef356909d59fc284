''' <summary>
''' Checks password encryption of the settings file through Settings: turning it on and off,
''' refusing short, wrong or missing passwords, and AesHelper's HMAC check on altered data. Restart
''' clears the key held in memory, so the next read of an encrypted file needs SetPassword again.
''' </summary>
Public Class PasswordTests

    ''' <summary>
    ''' Returns only the exception text so tests can compare the exact user-facing wording.
    ''' </summary>
    Private Shared Function Message(action As Action) As String
        Return Assert.ThrowsAny(Of Exception)(action).Message
    End Function

    <Fact>
    Public Sub EncryptionOnHidesTheJsonAndTheRightPasswordReadsIt()
        FirstStart()
        Settings.AddAccount(New Settings.Account("first", "JBSWY3DPEHPK3PXP"))
        Settings.TurnEncryptionOn("abcd")

        ' The account name must not appear anywhere in the raw file once encryption is on.
        Assert.DoesNotContain("first", File.ReadAllText(SettingsFile))
        Assert.True(Settings.FileIsEncrypted())
        Restart()
        Settings.SetPassword("abcd")
        ' After the restart, only the password given to SetPassword lets the accounts be read
        ' again.
        Assert.Equal({"first"}, Settings.GetListOfAccountNames())
    End Sub

    <Fact>
    Public Sub AWrongOrMissingPasswordIsRefused()
        FirstStart()
        Settings.AddAccount(New Settings.Account("first", "JBSWY3DPEHPK3PXP"))
        Settings.TurnEncryptionOn("abcd")

        Restart()
        ' Without any password, a read of the encrypted file fails.
        Assert.Equal("Password is required for encrypted file.", Message(Sub() Settings.GetListOfAccountNames()))
        ' A password one character off is refused when the contents are decrypted.
        Settings.SetPassword("abce")
        Assert.Equal("Unable to decrypt contents with supplied password.", Message(Sub() Settings.GetListOfAccountNames()))
    End Sub

    <Fact>
    Public Sub EncryptionOffStaysOffThroughLaterSaves()
        FirstStart()
        Settings.AddAccount(New Settings.Account("first", "JBSWY3DPEHPK3PXP"))
        Settings.TurnEncryptionOn("abcd")
        Settings.TurnEncryptionOff()
        ' This save comes after TurnEncryptionOff and must still be written in plain form.
        Settings.AddAccount(New Settings.Account("second", "GEZDGNBVGY3TQOJQ"))

        Assert.False(Settings.FileIsEncrypted())
        Assert.Equal(2, StoredAccounts().Count)
    End Sub

    <Fact>
    Public Sub AShortPasswordIsRefusedAndTheFileStaysPlain()
        FirstStart()
        Settings.AddAccount(New Settings.Account("first", "JBSWY3DPEHPK3PXP"))

        ' Three characters is one under the minimum of four, so the call throws and the file stays
        ' plain and usable.
        Assert.Equal("Password must be at least 4 characters", Message(Sub() Settings.TurnEncryptionOn("abc")))
        Assert.False(Settings.FileIsEncrypted())
        Settings.AddAccount(New Settings.Account("second", "GEZDGNBVGY3TQOJQ"))
        Assert.Equal(2, StoredAccounts().Count)
    End Sub

    <Fact>
    Public Sub OneChangedByteFailsTheHmac()
        Dim key = AesHelper.StringToKey("abcd")
        ' StringToKey turns the password into a key, and the same key must decrypt what it
        ' encrypted.
        Dim data = AesHelper.EncryptString("{""Accounts"":[]}", key)
        Assert.Equal("{""Accounts"":[]}", AesHelper.DecryptToString(data, key))

        ' Flipping the lowest bit of a single byte of the encrypted data is enough for Decrypt to
        ' reject it with the HMAC message.
        data(20) = data(20) Xor CByte(1)
        Assert.Equal("Invalid HMAC.", Message(Sub() AesHelper.Decrypt(data, key)))
    End Sub
End Class
