' Stores named accounts with their secret keys as JSON in a file under the user's profile folder,
' optionally encrypted with a password-derived key. Each public account operation reads the whole
' file through getSettings, edits the Accounts array and writes everything back through
' saveSettings. Whether the file is encrypted is judged from its content: text starting with "{"
' is plain JSON, anything else needs mKey. On an encrypted file, SetPassword must run before any
' account call, or getSettings throws. The folder and a file with an empty account list are
' created on first read.
Imports System.IO
Imports ezjson
Imports OtpNet


Public Class Settings
    ''' <summary>
    ''' An empty key means no password is set. Saves write plain JSON while it is empty and encrypt
    ''' once it is set. The key is shared, and kept until encryption is turned off.
    ''' </summary>
    Private Shared mKey As Byte() = {}

    ''' <summary>
    ''' Replaces the entry at index. An index outside the current list makes the indexer throw
    ''' before anything is written.
    ''' </summary>
    Public Shared Sub EditAccount(index As Integer, account As Account)
        Dim setting As Dictionary(Of String, JSONValue) = getSettings()
        getAccountsList(setting).Item(index) = New JSONValue(account.ToJson())
        saveSettings(setting)
    End Sub

    ''' <summary>
    ''' Only sets the shared key; nothing is re-read or rewritten here. From now on every save
    ''' encrypts with it.
    ''' </summary>
    Public Shared Sub SetPassword(password As String)
        If password.Length < 4 Then
            Throw New ArgumentException("Password must be at least 4 characters")
        End If
        mKey = AesHelper.StringToKey(password)
    End Sub

    ''' <summary>
    ''' Appends at the end, so the new account's index equals the previous count.
    ''' </summary>
    Public Shared Sub AddAccount(Acct As Account)
        Dim setting As Dictionary(Of String, JSONValue) = getSettings()
        getAccountsList(setting).Add(New JSONValue(Acct.ToJson()))
        saveSettings(setting)
    End Sub

    Public Shared Function GetAccount(index As Integer) As Account
        Dim settings As Dictionary(Of String, JSONValue) = getSettings()
        Return New Account(getAccountsList(settings).Item(index).GetKnownObjectAsDictionary())
    End Function

    ''' <summary>
    ''' Later accounts shift down by one. For example, deleting index 1 of three accounts makes the
    ''' old index 2 become index 1.
    ''' </summary>
    Public Shared Sub DeleteAccount(index As Integer)
        Dim settings As Dictionary(Of String, JSONValue) = getSettings()
        Dim accts As List(Of JSONValue) = getAccountsList(settings)
        accts.RemoveAt(index)
        saveSettings(settings)
    End Sub


    ''' <summary>
    ''' Names come back in file order, so a name's position is the index that GetAccount,
    ''' EditAccount and DeleteAccount expect.
    ''' </summary>
    Public Shared Function GetListOfAccountNames() As List(Of String)
        Dim settings As Dictionary(Of String, JSONValue) = getSettings()
        Dim acctNames As New List(Of String)
        For Each obj In getAccountsList(settings)
            Dim Acct As New Account(obj.GetKnownObjectAsDictionary)
            acctNames.Add(Acct.Name)
        Next
        Return acctNames
    End Function

#Region "privates"
    ''' <summary>
    ''' Assumes an "Accounts" key holding an array, which defaultSettingsObj guarantees for newly
    ''' created files.
    ''' </summary>
    Private Shared Function getAccountsList(settings As Dictionary(Of String, JSONValue)) As List(Of JSONValue)
        Return settings.Item("Accounts").GetKnownArrayAsList()
    End Function


    Private Shared Function pathToSettingsFolder() As String
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Cw2FaSettings")
        If Not Directory.Exists(folder) Then
            Directory.CreateDirectory(folder)
        End If

        Return folder
    End Function

    Private Shared Function getSettingsFromNonEncryptedFile() As Dictionary(Of String, JSONValue)
        Return JSON.DecodeFromStr(GetFileAsString())
    End Function

    ''' <summary>
    ''' A missing file is first written as plain default JSON, so a fresh install always reads as
    ''' unencrypted.
    ''' </summary>
    Private Shared Function GetFileAsString() As String
        Dim filepath As String = Path.Combine(pathToSettingsFolder(), "Cw2FaSettings.txt")
        If Not File.Exists(filepath) Then
            Dim settingAsJSON = JSON.EncodeToStr(defaultSettingsObj)
            File.WriteAllText(filepath, settingAsJSON)
        End If

        Return File.ReadAllText(filepath)
    End Function

    Public Shared Function FileIsEncrypted() As Boolean
        ' -- ezjson requres the opening character to be {
        ' -- if not, assume the file is encrypted.
        Dim contents As String = GetFileAsString()
        ' Because the read can create the file, this returns False on first run.
        Return Not contents.StartsWith("{")
    End Function

    Private Shared Sub saveSettings(settings As Dictionary(Of String, JSONValue))
        Dim settingAsJSON As String = JSON.EncodeToStr(settings)

        ' Saving with a key set turns a plain file into an encrypted one.
        If mKey.Length > 0 Then
            settingAsJSON = encryptContents(settingAsJSON)
        End If

        Dim filepath As String = Path.Combine(pathToSettingsFolder(), "Cw2FaSettings.txt")
        File.WriteAllText(filepath, settingAsJSON)
    End Sub

    Private Shared Function getSettings() As Dictionary(Of String, JSONValue)
        Dim contents As String = GetFileAsString()

        ' A plain file parses even when a key is set, so a stale key does no harm here.
        If contents.StartsWith("{") = False Then
            If mKey.Length = 0 Then
                Throw New ArgumentException("Password is required for encrypted file.")
            End If

            Try
                contents = decryptContents(contents)
            Catch ex As Exception
                Throw New Exception("Unable to decrypt contents with supplied password.")
            End Try
        End If

        Return JSON.DecodeFromStr(contents)
    End Function

    Private Shared Function defaultSettingsObj() As Dictionary(Of String, JSONValue)
        Dim obj As New Dictionary(Of String, JSONValue)
        Dim accts As New List(Of JSONValue)

        obj.Add("Accounts", New JSONValue(accts))
        Return obj
    End Function

    ''' <summary>
    ''' The order matters. The file is decrypted with the current key first, then written as plain
    ''' JSON, and only then is the key cleared so later saves stay plain. If decryption fails, the
    ''' file and key are left unchanged.
    ''' </summary>
    Public Shared Sub TurnEncryptionOff()
        If FileIsEncrypted = False Then
            Throw New Exception("The file is not properly encrypted.")
        End If
        Dim settingAsJSON As String

        Dim settings As Dictionary(Of String, JSONValue) = getSettings()
        settingAsJSON = JSON.EncodeToStr(settings)

        Dim filepath As String = Path.Combine(pathToSettingsFolder(), "Cw2FaSettings.txt")
        File.WriteAllText(filepath, settingAsJSON)
        mKey = {}
    End Sub

    ''' <summary>
    ''' The plain settings are read before the key exists. SetPassword throws for short passwords
    ''' before anything is written, and saveSettings then encrypts because the key is now non-empty.
    ''' </summary>
    Public Shared Sub TurnEncryptionOn(password As String)
        If FileIsEncrypted = True Then
            Throw New Exception("The file is already encrypted.")
        End If

        Dim settings As Dictionary(Of String, JSONValue) = getSettings()

        SetPassword(password)

        saveSettings(settings)
    End Sub

    ''' <summary>
    ''' Reverses encryptContents: Base32 text to bytes, then AES decryption with mKey.
    ''' </summary>
    Private Shared Function decryptContents(contents As String) As String
        If contents.Length <= 10 Then
            Throw New ArgumentException("Contents must be greator than 10 characters")
        End If

        Dim encryptedText As Byte() = Base32Encoding.ToBytes(contents)
        Return AesHelper.DecryptToString(encryptedText, mKey)
    End Function

    ''' <summary>
    ''' The encrypted bytes are stored as Base32 text, which cannot begin with "{". FileIsEncrypted
    ''' and getSettings depend on this.
    ''' </summary>
    Private Shared Function encryptContents(contents As String) As String
        If contents.Length <= 10 Then
            Throw New ArgumentException("Contents must be greator than 10 characters")
        End If

        Dim strBytes As Byte() = AesHelper.StringToBytes(contents)
        Dim asEncrypted As Byte() = AesHelper.Encrypt(strBytes, mKey)
        Return Base32Encoding.ToString(asEncrypted)
    End Function

#End Region

    ''' <summary>
    ''' Immutable name/key pair, persisted under the JSON keys AccountName and SecretKey.
    ''' </summary>
    Public Class Account
        Public ReadOnly Name As String
        Public ReadOnly Key As String

        Public Sub New(AcctName As String, SecretKey As String)
            ' Blank or whitespace-only values are rejected, but accepted values are stored
            ' untrimmed.
            If AcctName.Trim = "" Then
                Throw New Exception("Account name is required")
            End If

            If SecretKey.Trim = "" Then
                Throw New Exception("Key is required")
            End If

            Name = AcctName
            Key = SecretKey
        End Sub

        ''' <summary>
        ''' No validation on load. A missing key throws from the dictionary lookup.
        ''' </summary>
        Public Sub New(acct As Dictionary(Of String, JSONValue))
            Name = acct("AccountName").GetKnownString
            Key = acct("SecretKey").GetKnownString
        End Sub

        ''' <summary>
        ''' Produces exactly the dictionary that the dictionary constructor reads back.
        ''' </summary>
        Public Function ToJson() As Dictionary(Of String, JSONValue)
            Dim settings As New Dictionary(Of String, JSONValue)
            settings.Add("AccountName", New JSONValue(Name))
            settings.Add("SecretKey", New JSONValue(Key))
            Return settings
        End Function
    End Class

End Class
