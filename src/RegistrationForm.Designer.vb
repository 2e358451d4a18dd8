<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegistrationForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RegistrationCodeTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.RegisterButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.ExpireDateInfoText = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'RegistrationCodeTextBox
        '
        Me.RegistrationCodeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RegistrationCodeTextBox.Location = New System.Drawing.Point(69, 23)
        Me.RegistrationCodeTextBox.Name = "RegistrationCodeTextBox"
        Me.RegistrationCodeTextBox.Size = New System.Drawing.Size(466, 19)
        Me.RegistrationCodeTextBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "登録キー:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RegisterButton
        '
        Me.RegisterButton.Location = New System.Drawing.Point(460, 58)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(75, 23)
        Me.RegisterButton.TabIndex = 2
        Me.RegisterButton.Text = "登録"
        Me.RegisterButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(379, 58)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "キャンセル"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'ExpireDateInfoText
        '
        Me.ExpireDateInfoText.AutoSize = True
        Me.ExpireDateInfoText.Location = New System.Drawing.Point(69, 63)
        Me.ExpireDateInfoText.Name = "ExpireDateInfoText"
        Me.ExpireDateInfoText.Size = New System.Drawing.Size(77, 12)
        Me.ExpireDateInfoText.TabIndex = 4
        Me.ExpireDateInfoText.Text = "試用期限表示"
        '
        'RegistrationForm
        '
        Me.AcceptButton = Me.RegisterButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(548, 99)
        Me.ControlBox = False
        Me.Controls.Add(Me.ExpireDateInfoText)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.RegisterButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RegistrationCodeTextBox)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(564, 137)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(564, 137)
        Me.Name = "RegistrationForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ユーザ登録"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RegistrationCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ExpireDateInfoText As System.Windows.Forms.Label
End Class
