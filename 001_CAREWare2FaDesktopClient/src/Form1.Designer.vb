<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.NameListComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DelButton = New System.Windows.Forms.Button()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.AddAccountButton = New System.Windows.Forms.Button()
        Me.Code = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.TimeLeftLabel = New System.Windows.Forms.Label()
        Me.CopyCodeButton = New System.Windows.Forms.Button()
        Me.UsePasswordCheckbox = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SysClockLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'NameListComboBox
        '
        Me.NameListComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameListComboBox.FormattingEnabled = True
        Me.NameListComboBox.IntegralHeight = False
        Me.NameListComboBox.Location = New System.Drawing.Point(12, 48)
        Me.NameListComboBox.Name = "NameListComboBox"
        Me.NameListComboBox.Size = New System.Drawing.Size(410, 28)
        Me.NameListComboBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Account:"
        '
        'DelButton
        '
        Me.DelButton.Location = New System.Drawing.Point(428, 48)
        Me.DelButton.Name = "DelButton"
        Me.DelButton.Size = New System.Drawing.Size(37, 28)
        Me.DelButton.TabIndex = 2
        Me.DelButton.Text = "Del"
        Me.DelButton.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(471, 48)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(37, 28)
        Me.EditButton.TabIndex = 3
        Me.EditButton.Text = "Edit"
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'AddAccountButton
        '
        Me.AddAccountButton.Location = New System.Drawing.Point(514, 48)
        Me.AddAccountButton.Name = "AddAccountButton"
        Me.AddAccountButton.Size = New System.Drawing.Size(37, 28)
        Me.AddAccountButton.TabIndex = 4
        Me.AddAccountButton.Text = "Add"
        Me.AddAccountButton.UseVisualStyleBackColor = True
        '
        'Code
        '
        Me.Code.AutoSize = True
        Me.Code.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!)
        Me.Code.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Code.Location = New System.Drawing.Point(12, 122)
        Me.Code.Name = "Code"
        Me.Code.Size = New System.Drawing.Size(134, 37)
        Me.Code.TabIndex = 5
        Me.Code.Text = "000 000"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Code:"
        '
        'ProgressBar
        '
        Me.ProgressBar.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ProgressBar.Location = New System.Drawing.Point(284, 137)
        Me.ProgressBar.MarqueeAnimationSpeed = 1
        Me.ProgressBar.Maximum = 30
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(267, 23)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar.TabIndex = 7
        Me.ProgressBar.Value = 30
        '
        'TimeLeftLabel
        '
        Me.TimeLeftLabel.AutoSize = True
        Me.TimeLeftLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLeftLabel.Location = New System.Drawing.Point(171, 90)
        Me.TimeLeftLabel.Name = "TimeLeftLabel"
        Me.TimeLeftLabel.Size = New System.Drawing.Size(81, 20)
        Me.TimeLeftLabel.TabIndex = 8
        Me.TimeLeftLabel.Text = "Expires in "
        '
        'CopyCodeButton
        '
        Me.CopyCodeButton.Location = New System.Drawing.Point(166, 132)
        Me.CopyCodeButton.Name = "CopyCodeButton"
        Me.CopyCodeButton.Size = New System.Drawing.Size(102, 28)
        Me.CopyCodeButton.TabIndex = 9
        Me.CopyCodeButton.Text = "Copy Code"
        Me.CopyCodeButton.UseVisualStyleBackColor = True
        '
        'UsePasswordCheckbox
        '
        Me.UsePasswordCheckbox.AutoSize = True
        Me.UsePasswordCheckbox.Location = New System.Drawing.Point(16, 193)
        Me.UsePasswordCheckbox.Name = "UsePasswordCheckbox"
        Me.UsePasswordCheckbox.Size = New System.Drawing.Size(121, 17)
        Me.UsePasswordCheckbox.TabIndex = 10
        Me.UsePasswordCheckbox.Text = "Password Protected"
        Me.UsePasswordCheckbox.UseVisualStyleBackColor = True
        '
        'SysClockLabel
        '
        Me.SysClockLabel.AutoSize = True
        Me.SysClockLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.SysClockLabel.Location = New System.Drawing.Point(175, 190)
        Me.SysClockLabel.Name = "SysClockLabel"
        Me.SysClockLabel.Size = New System.Drawing.Size(113, 20)
        Me.SysClockLabel.TabIndex = 11
        Me.SysClockLabel.Text = "SysClockLabel"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 241)
        Me.Controls.Add(Me.SysClockLabel)
        Me.Controls.Add(Me.UsePasswordCheckbox)
        Me.Controls.Add(Me.CopyCodeButton)
        Me.Controls.Add(Me.TimeLeftLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Code)
        Me.Controls.Add(Me.AddAccountButton)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.DelButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NameListComboBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "CAREWare 2 Factor Desktop Authenticator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NameListComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DelButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents AddAccountButton As System.Windows.Forms.Button
    Friend WithEvents Code As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TimeLeftLabel As System.Windows.Forms.Label
    Friend WithEvents CopyCodeButton As System.Windows.Forms.Button
    Friend WithEvents UsePasswordCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SysClockLabel As System.Windows.Forms.Label

End Class
