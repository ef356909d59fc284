''' <summary>
''' Drives Form1 and the Settings account store from a fresh start, checking which controls are
''' shown or enabled and what account list ends up in the settings file. Each test calls FirstStart
''' first, which deletes the file and clears the stored key, so no test sees accounts left by
''' another.
''' </summary>
Public Class AppTests

    ''' <summary>
    ''' Uses OtpNet's default TOTP settings on the base32 secret, so it gives the code for the
    ''' current time step only.
    ''' </summary>
    Private Shared Function CodeOf(secret As String) As String
        Return New OtpNet.Totp(OtpNet.Base32Encoding.ToBytes(secret)).ComputeTotp()
    End Function

    <Fact>
    Public Sub FirstStartWritesAnEmptyProfileAndHidesTheCode()
        FirstStart()
        Using f As New Form1()
            f.Show()
            Assert.Empty(StoredAccounts())
            ' With no accounts nothing is selected, so there is no code to show and nothing to
            ' copy, delete or edit.
            Assert.False(f.Code.Visible)
            Assert.False(f.CopyCodeButton.Visible)
            Assert.False(f.DelButton.Enabled)
            Assert.False(f.EditButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ShowsTheCodeOfTheSelectedAccount()
        FirstStart()
        Settings.AddAccount(New Settings.Account("first", "JBSWY3DPEHPK3PXP"))
        Settings.AddAccount(New Settings.Account("second", "GEZDGNBVGY3TQOJQ"))
        Using f As New Form1()
            f.Show()
            ' The code is taken before the selection and again afterwards, so the test still
            ' passes if the time step changes between the form computing its code and the assert.
            Dim before = CodeOf("GEZDGNBVGY3TQOJQ")
            ' Index 1 is the second account added, because accounts keep the order in which
            ' AddAccount stored them.
            f.NameListComboBox.SelectedIndex = 1
            Dim shown = f.Code.Text
            Assert.Contains(shown, {before, CodeOf("GEZDGNBVGY3TQOJQ")})
            Assert.NotEqual(CodeOf("JBSWY3DPEHPK3PXP"), shown)
            Assert.True(f.Code.Visible)
            Assert.True(f.DelButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AddEditAndDeleteByIndexKeepTheFileOrder()
        FirstStart()
        For Each name In {"a", "b", "c"}
            Settings.AddAccount(New Settings.Account(name, "KEY" & name))
        Next
        ' Edit and delete take list positions: editing index 1 turns a,b,c into a,B,c, then
        ' deleting index 0 leaves B,c.
        Settings.EditAccount(1, New Settings.Account("B", "KEYB"))
        Settings.DeleteAccount(0)

        Assert.Equal({"B", "c"}, Settings.GetListOfAccountNames())
        Assert.Equal("KEYB", Settings.GetAccount(0).Key)
        ' Checks the file itself, not only the in-memory list, so the saved order must match as
        ' well.
        Dim stored = StoredAccounts()
        Assert.Equal("c", stored(1).GetKnownObjectAsDictionary()("AccountName").GetKnownString())
    End Sub
End Class
