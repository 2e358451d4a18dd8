Imports System.Reflection
Imports wrap_printer

''' <summary>
''' Shares the UI collection so the trial state is never changed while a form test runs.
''' </summary>
<Collection("UI")>
Public Class RegistrationTests
    Private Shared Function Constant(ByVal name As String) As String
        ' Reads a private shared field of RegistrationChecker as a string; a renamed field makes
        ' GetField return Nothing and the call throw.
        Return CStr(GetType(RegistrationChecker).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
    End Function

    ''' <summary>Default settings and a checker that has not run yet, as at the program's first start.</summary>
    Private Shared Sub FreshStart()
        ' Reset puts every setting, including the trial marker and start date, back to its
        ' default.
        wrap_printer.My.MySettings.Default.Reset()
        ' phase is shared and lasts for the whole process, so it is set back to Initialize to make
        ' the next DoesBlock run its first-start path again.
        GetType(RegistrationChecker).GetField("phase", BindingFlags.NonPublic Or BindingFlags.Static) _
            .SetValue(Nothing, RegistrationChecker.RegistrationPhase.Initialize)
    End Sub

    <Fact>
    Public Sub Trial_FirstStartBeginsTrialFromToday()
        FreshStart()

        Assert.False(RegistrationChecker.DoesBlock())

        Dim settings As wrap_printer.My.MySettings = wrap_printer.My.MySettings.Default
        Assert.Equal(Constant("DONE_INI"), settings.ini)
        Dim startDate As Date
        ' date_dec reports whether the stored value decodes and hands back the trial start, which
        ' must be today.
        Assert.True(Registration.date_dec(settings.doi, startDate))
        Assert.Equal(Date.Today, startDate.Date)
    End Sub

    <Fact>
    Public Sub Trial_ExpiredAsksForAKeyAndBlocks()
        FreshStart()
        Dim settings As wrap_printer.My.MySettings = wrap_printer.My.MySettings.Default
        settings.ini = Constant("DONE_INI")
        ' A start 31 days back is one day past the 30-day trial that the expiry text below is
        ' built from.
        settings.doi = Registration.date_enc(Date.Now.AddDays(-31))
        Dim dialogs As New Dialogs()
        Dim blocked As Boolean
        Dim askedForKey As Boolean

        Try
            dialogs.Run(Sub() blocked = RegistrationChecker.DoesBlock(), _
                Sub(f)
                    If TypeOf f Is RegistrationForm Then
                        askedForKey = True
                        CType(f, RegistrationForm).CancelBtn.PerformClick()
                    Else
                        ' Any other window, such as the expiry message, is accepted after its text
                        ' is recorded.
                        f.DialogResult = DialogResult.OK
                    End If
                End Sub)
        Finally
            ' Restored in Finally, so the expired trial cannot leak into later tests even when an
            ' assert or the dialog fails.
            FreshStart()
        End Try

        Assert.True(blocked)
        Assert.True(askedForKey)
        Assert.Equal({wrap_printer.My.Resources.Message_TrialExpired}, dialogs.Messages)
    End Sub

    <Fact>
    Public Sub Registration_InvalidKeyIsRefusedAndDialogStays()
        FreshStart()
        ' A first DoesBlock records today as the trial start, which the expiry text is then built
        ' from.
        RegistrationChecker.DoesBlock()
        Dim dialogs As New Dialogs()
        Dim stayed As Boolean
        Dim expireText As String = Nothing
        Dim registered As Boolean

        dialogs.Run(Sub() registered = RegistrationChecker.RequestRegistration(), _
            Sub(f)
                Dim frm As RegistrationForm = TryCast(f, RegistrationForm)
                If frm Is Nothing Then
                    f.DialogResult = DialogResult.OK
                    Return
                End If
                expireText = frm.ExpireDateInfoText.Text
                frm.RegistrationCodeTextBox.Text = "not a key"
                frm.RegisterButton.PerformClick()
                ' Read after the refusal message has been answered; a bad key must leave the form
                ' open.
                stayed = frm.Visible
                frm.CancelBtn.PerformClick()
            End Sub)

        Assert.False(registered)
        Assert.True(stayed)
        Assert.Equal({wrap_printer.My.Resources.Message_InvalidRegistrationCode}, dialogs.Messages)
        Dim startDate As Date
        Registration.date_dec(wrap_printer.My.MySettings.Default.doi, startDate)
        ' The shown expiry is the trial start plus 30 days, in the resource's date format.
        Assert.Equal(Format(startDate.AddDays(30), wrap_printer.My.Resources.TEXT_EXPIRE_DATE_INFO), expireText)
    End Sub

    <Fact>
    Public Sub ValidateRegistrationCode_TellsEachWayAKeyFails()
        Assert.Equal(Registration.ValidationResult.InvalidBase64, Registration.ValidateRegistrationCode("not base64!"))
        ' Ten zero bytes decode as Base64 but have the wrong length.
        Assert.Equal(Registration.ValidationResult.LengthNotMatch, Registration.ValidateRegistrationCode(Convert.ToBase64String(New Byte(9) {})))
        Dim random(44) As Byte
        ' A fixed seed makes the 45 bytes the same on every run; the length then passes and only
        ' the digest check fails.
        Dim rnd As New Random(1)
        rnd.NextBytes(random)
        Assert.Equal(Registration.ValidationResult.DigestNotMatch, Registration.ValidateRegistrationCode(Convert.ToBase64String(random)))
    End Sub
End Class
