<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Account
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Account))
        Me.AccountName = New System.Windows.Forms.TextBox()
        Me.SecretKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ActionDescription = New System.Windows.Forms.Label()
        Me.ShowHideButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'AccountName
        '
        Me.AccountName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.AccountName.Location = New System.Drawing.Point(42, 105)
        Me.AccountName.Name = "AccountName"
        Me.AccountName.Size = New System.Drawing.Size(540, 26)
        Me.AccountName.TabIndex = 0
        '
        'SecretKey
        '
        Me.SecretKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.SecretKey.Location = New System.Drawing.Point(42, 182)
        Me.SecretKey.Name = "SecretKey"
        Me.SecretKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SecretKey.Size = New System.Drawing.Size(459, 26)
        Me.SecretKey.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(38, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Account Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(38, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Secret Key:"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(426, 238)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(75, 23)
        Me.SaveButton.TabIndex = 4
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(507, 238)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ActionDescription
        '
        Me.ActionDescription.AutoSize = True
        Me.ActionDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionDescription.Location = New System.Drawing.Point(38, 35)
        Me.ActionDescription.Name = "ActionDescription"
        Me.ActionDescription.Size = New System.Drawing.Size(156, 20)
        Me.ActionDescription.TabIndex = 6
        Me.ActionDescription.Text = "Action Description"
        '
        'ShowHideButton
        '
        Me.ShowHideButton.Location = New System.Drawing.Point(507, 182)
        Me.ShowHideButton.Name = "ShowHideButton"
        Me.ShowHideButton.Size = New System.Drawing.Size(75, 23)
        Me.ShowHideButton.TabIndex = 7
        Me.ShowHideButton.Text = "< Show"
        Me.ShowHideButton.UseVisualStyleBackColor = True
        '
        'Account
        '
        Me.AcceptButton = Me.SaveButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(615, 284)
        Me.Controls.Add(Me.ShowHideButton)
        Me.Controls.Add(Me.ActionDescription)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SecretKey)
        Me.Controls.Add(Me.AccountName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Account"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Account"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AccountName As TextBox
    Friend WithEvents SecretKey As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents SaveButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents ActionDescription As Label
    Friend WithEvents ShowHideButton As Button
End Class
