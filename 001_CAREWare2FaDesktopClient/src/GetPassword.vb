''' <summary>
''' Password prompt. Save refuses an empty field; otherwise it sets SubmitPressed and closes. Cancel
''' closes with SubmitPressed still False, so a caller can read the flag afterwards to tell the two
''' apart. Show/Hide toggles masking based on the current "*" mask.
''' </summary>
Public Class GetPassword
    Public SubmitPressed As Boolean = False

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        If Password.Text.Length = 0 Then
            MsgBox("Password is required", , "CAREWare 2FA")
            Exit Sub
        End If
        SubmitPressed = True
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub ShowPasswords_Click(sender As Object, e As EventArgs) Handles ShowPasswords.Click
        If Password.PasswordChar = "*" Then
            Password.PasswordChar = Nothing
            ShowPasswords.Text = "< Hide"
        Else
            Password.PasswordChar = "*"
            ShowPasswords.Text = "< Show"
        End If
    End Sub
End Class
