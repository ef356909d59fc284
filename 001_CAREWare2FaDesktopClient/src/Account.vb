''' <summary>
''' Modal form that collects an account name and a secret key. Save refuses to close while either
''' field is blank after trimming, and sets SavedClicked before closing. Cancel closes with the flag
''' left False, so the caller reads SavedClicked after the form closes to tell a save from a cancel.
''' </summary>
Public Class Account

    Public SavedClicked As Boolean = False

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        If AccountName.Text.Trim() = "" Then
            MsgBox("Account name is required to save.")
            AccountName.Focus()
            Exit Sub
        End If
        If SecretKey.Text.Trim() = "" Then
            MsgBox("Secret key is required to save.")
            SecretKey.Focus()
            Exit Sub
        End If
        SavedClicked = True
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub ShowHideButton_Click(sender As Object, e As EventArgs) Handles ShowHideButton.Click
        ' Toggles masking: an empty PasswordChar shows the key as typed, and "*" hides it again.
        If SecretKey.PasswordChar = "*" Then
            SecretKey.PasswordChar = ""
            ShowHideButton.Text = "< Hide"
        Else
            SecretKey.PasswordChar = "*"
            ShowHideButton.Text = "< Show"
        End If
    End Sub
End Class
