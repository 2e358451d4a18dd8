''' <summary>
''' Checks the code typed by the user with Registration.ValidateRegistrationCode. A valid code hides
''' the form, reports success and sets DialogResult to OK. An invalid code shows a warning and
''' leaves the form open for another try.
''' </summary>
Public Class RegistrationForm

    Private Sub RegisterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click

        Dim Key As String = Me.RegistrationCodeTextBox.Text

        Dim RegisteredDay As Long = 0
        Dim RegisterialExpirationDay As Integer = 0
        Dim UserType As Byte = 0

        ' The zeroed day and user-type variables are passed in but not read again here; only the
        ' returned result decides the outcome.
        Dim Result As Registration.ValidationResult = Registration.ValidateRegistrationCode(Key, RegisteredDay, RegisterialExpirationDay, UserType)

        If Result = Registration.ValidationResult.Valid Then
            Me.RegistrationCodeTextBox.Focus()
            Me.Hide()
            MsgBox(My.Resources.Message_ValidRegstrationCode, MsgBoxStyle.Information, Application.ProductName)
            ' DialogResult is set after the message box closes, so the caller receives OK only
            ' once the user has dismissed the success message.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox(My.Resources.Message_InvalidRegistrationCode, MsgBoxStyle.Exclamation, Application.ProductName)
        End If

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.RegistrationCodeTextBox.Focus()
        Me.Hide()
        ' Cancel is reported without validating anything in the text box.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
