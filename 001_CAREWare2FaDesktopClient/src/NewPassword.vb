''' <summary>
''' Collects a new password or PIN typed twice. Save rejects entries shorter than 4 characters or
''' that differ from the confirmation, and focuses the field to correct. Only when both checks pass
''' does it set SavePressed and close, so the flag stays False after Cancel. Show/Hide switches both
''' fields' masking together, keyed off the first field's mask.
''' </summary>
Public Class NewPassword
    Public SavePressed As Boolean = False

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        If Password.Text.Length < 4 Then
            MsgBox("Password or pin must be at lease 4 characters long", , "CAREWare 2FA")
            Password.Focus()
            Exit Sub
        End If
        If Not Password.Text = ConfirmPassword.Text Then
            MsgBox("Passwords do not match", , "CAREWare 2FA")
            ConfirmPassword.Focus()
            Exit Sub
        End If

        SavePressed = True
        Me.Close()
    End Sub

    Private Sub ShowPasswords_Click(sender As Object, e As EventArgs) Handles ShowPasswords.Click
        If Password.PasswordChar = "*" Then
            Password.PasswordChar = Nothing
            ConfirmPassword.PasswordChar = Nothing
            ShowPasswords.Text = "< Hide"
        Else
            Password.PasswordChar = "*"
            ConfirmPassword.PasswordChar = "*"
            ShowPasswords.Text = "< Show"
        End If
    End Sub
End Class
