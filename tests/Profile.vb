' Settings keeps its key and its file as shared state, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Profile
    Public ReadOnly SettingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Cw2FaSettings", "Cw2FaSettings.txt")

    ''' <summary>
    ''' No settings file and no password, as at the first start of a new process.
    ''' </summary>
    Public Sub FirstStart()
        File.Delete(SettingsFile)
        Restart()
    End Sub

    ''' <summary>
    ''' No password, as in a new process that finds the file already there.
    ''' </summary>
    Public Sub Restart()
        GetType(Settings).GetField("mKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, New Byte() {})
    End Sub

    Public Function StoredAccounts() As List(Of JSONValue)
        Return JSON.DecodeFromStr(File.ReadAllText(SettingsFile))("Accounts").GetKnownArrayAsList()
    End Function
End Module
