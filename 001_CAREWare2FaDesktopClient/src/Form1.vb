''' <summary>
''' Shows time-based one-time codes for a list of stored accounts and lets the user add, edit,
''' delete and copy them, and turn password protection of the settings file on or off. All account
''' data goes through Settings, and the combo box holds only the account names, so every action
''' finds its account by the selected index. The SelectedIndexChanged handler is the one place that
''' computes a code. The other handlers call it directly whenever a rebind or a time-window change
''' might not raise the event. Loading fails with a "cancel pressed" message when the password
''' prompt is dismissed, and the form then closes without an error box.
''' </summary>
Public Class Form1

    Public Sub New()
        InitializeComponent()
        ' The timer starts here, so a tick may arrive before Load has bound the list; an empty
        ' selection only hides the code controls.
        Timer1.Enabled = True
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The password is handed to Settings before any account name is read below.
            getPasswordIfNecessary()

            Dim listOfAccountNames = Settings.GetListOfAccountNames()
            NameListComboBox.DataSource = listOfAccountNames
            If listOfAccountNames.Count > 0 Then
                NameListComboBox.SelectedIndex = 0
            Else
                NameListComboBox.SelectedIndex = -1
                ' An empty list may raise no change event, so the handler is called directly to
                ' hide the code and disable Delete and Edit.
                NameListComboBox_SelectedIndexChanged(Nothing, Nothing)
            End If
        Catch ex As Exception
            ' This text is the sentinel thrown by getPasswordIfNecessary when the dialog is closed
            ' without submitting.
            If (ex.Message <> "cancel pressed") Then
                MsgBox(ex.Message, , "CAREWare 2FA") ' if "cancel pressed" then just close
            End If
            Me.Close()
        End Try
    End Sub

    Private Sub getPasswordIfNecessary()
        If Settings.FileIsEncrypted() Then
            Using getPw As New GetPassword()
                getPw.ShowDialog()
                If (Not getPw.SubmitPressed) Then
                    Throw New Exception("cancel pressed")
                End If
                Settings.SetPassword(getPw.Password.Text)
                ' Checking the box raises CheckedChanged, but the file is already encrypted, so
                ' that handler asks for no new password.
                UsePasswordCheckbox.Checked = True
            End Using
        End If
    End Sub

    ''' <summary>
    ''' This is the clock second of the last handled tick, so the display updates once per second
    ''' however often the timer fires.
    ''' </summary>
    Private lastSecond As Integer
    Dim window As Integer = -1 ' start with invalid number. must be either 0 or 30

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Dim currentTime = Now
            Dim boolRefresh As Boolean = False

            ' A window of -1 forces the first tick to run, set a window and raise a refresh.
            If window = -1 OrElse currentTime.Second <> lastSecond Then
                lastSecond = currentTime.Second

                ' Each minute splits at second 30, matching the 30-second TOTP step of the OtpNet
                ' default. For example, at second 45 the window is 30 and 30-(45-30)=15 seconds
                ' remain; at second 59, one remains.
                If lastSecond < 30 Then
                    If window <> 0 Then
                        boolRefresh = True
                    End If
                    window = 0
                Else
                    If window <> 30 Then
                        boolRefresh = True
                    End If
                    window = 30
                End If

                TimeLeftLabel.Text = "This code expires in " & (30 - (lastSecond - window)).ToString & " seconds."
                ProgressBar.Value = 30 - (lastSecond - window)
                SysClockLabel.Text = "Time used to calculate code: " & currentTime.ToString("h:mm:ss")

                ' A refresh happens only when the window flips, at :00 or :30, so the code is
                ' recomputed once per step rather than every second.
                If boolRefresh Then
                    NameListComboBox_SelectedIndexChanged(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    Private Sub AddAccountButton_Click(sender As Object, e As EventArgs) Handles AddAccountButton.Click
        Try
            Using acct As New Account
                acct.ActionDescription.Text = "Add new 2 Factor Account"
                acct.ShowDialog()
                If Not acct.SavedClicked Then
                    Return
                End If

                Dim account As New Settings.Account(acct.AccountName.Text, acct.SecretKey.Text)
                Settings.AddAccount(account)

                Dim listOfAccountNames = Settings.GetListOfAccountNames()
                NameListComboBox.DataSource = listOfAccountNames
                NameListComboBox.SelectedIndex = listOfAccountNames.Count - 1
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, , "CAREWare 2FA")
        End Try
    End Sub

    Private Sub showControls(show As Boolean)
        Code.Visible = show
        TimeLeftLabel.Visible = show
        CopyCodeButton.Visible = show
        ProgressBar.Visible = show
    End Sub

    Private Sub NameListComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles NameListComboBox.KeyDown
        ' Every key is swallowed, so the selected name can't be typed over or changed from the
        ' keyboard.
        e.SuppressKeyPress = True
    End Sub

    Private Sub NameListComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NameListComboBox.SelectedIndexChanged
        Try
            showControls(False)
            If NameListComboBox.SelectedIndex > -1 Then
                Dim account = Settings.GetAccount(NameListComboBox.SelectedIndex)
                ' The stored key is read as Base32 text. A malformed key throws here and is
                ' reported by the Catch below.
                Dim secret = OtpNet.Base32Encoding.ToBytes(account.Key)

                Dim otpCode As New OtpNet.Totp(secret)
                ' ComputeTotp uses the current time, so this code belongs to the window the timer
                ' has just shown.
                Code.Text = otpCode.ComputeTotp
                showControls(True)
                DelButton.Enabled = True
                EditButton.Enabled = True
            Else
                DelButton.Enabled = False
                EditButton.Enabled = False
            End If
        Catch ex As Exception
            ' On failure Delete and Edit stay enabled, so the account whose key failed can still
            ' be corrected or removed.
            DelButton.Enabled = True
            EditButton.Enabled = True
            showControls(False)
            MsgBox(ex.Message, , "CAREWare 2FA")
        End Try
    End Sub

    Private Sub DelButton_Click(sender As Object, e As EventArgs) Handles DelButton.Click
        Try
            If NameListComboBox.SelectedIndex > -1 Then
                If MsgBox("Delete " & NameListComboBox.SelectedItem.ToString() & "?", MsgBoxStyle.YesNo, "CAREWare 2FA") = MsgBoxResult.Yes Then
                    NameListComboBox.Text = ""

                    Settings.DeleteAccount(NameListComboBox.SelectedIndex)

                    Dim listOfAccountNames = Settings.GetListOfAccountNames()
                    NameListComboBox.DataSource = listOfAccountNames
                    If listOfAccountNames.Count > 0 Then
                        NameListComboBox.SelectedIndex = 0
                    Else
                        NameListComboBox.SelectedIndex = -1
                    End If

                    ' Rebinding to index 0 may leave SelectedIndex unchanged and raise no event,
                    ' so the code is refreshed explicitly.
                    NameListComboBox_SelectedIndexChanged(Nothing, Nothing)
                End If
            Else
                DelButton.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "CAREWare 2FA")
        End Try
    End Sub

    Private Sub CopyCodeButton_Click(sender As Object, e As EventArgs) Handles CopyCodeButton.Click
        Try
            My.Computer.Clipboard.SetText(Code.Text)
            CopyCodeButton.Text = "Copied: " & Code.Text
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub EditButton_Click(sender As Object, e As EventArgs) Handles EditButton.Click
        Try
            Using acct As New Account
                acct.ActionDescription.Text = "Edit existing 2 Factor Account"

                ' Edit is disabled while nothing is selected, so this index normally points to an
                ' existing account.
                Dim account = Settings.GetAccount(NameListComboBox.SelectedIndex)
                acct.AccountName.Text = account.Name
                acct.SecretKey.Text = account.Key

                acct.ShowDialog()
                If Not acct.SavedClicked Then
                    Return
                End If

                ' OK clicked
                Dim idx As Integer = NameListComboBox.SelectedIndex
                Dim editedAccount As New Settings.Account(acct.AccountName.Text, acct.SecretKey.Text)
                Settings.EditAccount(idx, editedAccount)

                Dim listOfAccountNames = Settings.GetListOfAccountNames()
                NameListComboBox.DataSource = listOfAccountNames
                ' Rebinding selects the first entry, so the edited account is selected again. Its code
                ' is recomputed for the edited key, since that may raise no change event.
                NameListComboBox.SelectedIndex = idx
                NameListComboBox_SelectedIndexChanged(Nothing, Nothing)
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, , "CAREWare 2FA")
        End Try
    End Sub

    Private Sub UsePasswordCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles UsePasswordCheckbox.CheckedChanged
        Try
            If UsePasswordCheckbox.Checked = False Then
                If Settings.FileIsEncrypted() Then
                    'Confirm with user
                    If MsgBox("Remove password and decrypt settings file?", MsgBoxStyle.YesNo, "CAREWare 2FA") = MsgBoxResult.Yes Then
                        Settings.TurnEncryptionOff()
                    Else
                        ' Re-checking the box raises CheckedChanged again. The file is still
                        ' encrypted, so that pass does nothing.
                        UsePasswordCheckbox.Checked = Not UsePasswordCheckbox.Checked
                    End If
                End If
            Else
                If Not Settings.FileIsEncrypted Then
                    Using newPw As New NewPassword
                        newPw.ShowDialog()
                        If newPw.SavePressed Then
                            Settings.TurnEncryptionOn(newPw.Password.Text)
                        Else
                            ' Unchecking raises CheckedChanged again. The file is still
                            ' unencrypted, so that pass does nothing.
                            UsePasswordCheckbox.Checked = Not UsePasswordCheckbox.Checked
                        End If
                    End Using
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "CAREWare 2FA")
            ' The box goes back to its previous state after a failure. The handler then runs again
            ' and does nothing, as long as the failed call left the file's encryption as it was.
            UsePasswordCheckbox.Checked = Not UsePasswordCheckbox.Checked
        End Try
    End Sub

End Class
