' Decides at run time whether the program may be used. A valid saved registration code allows use;
' otherwise a trial runs from a first-start date kept in settings, and after it expires the user
' is asked to register. State is shared: phase starts at Initialize, and init runs on the first
' DoesBlock call. Every RequestRegistration reuses one RegistrationForm instance.
Partial Public Class RegistrationChecker
    Private Const NOTYET_INI As String = "IFpGV3x8feJ6HZvYlZ/AGD+26LJDc01MVw=="
    Private Const DONE_INI As String = "IEZ8fHx8BYXWwx6znvVLKR51/SmkX0dMTQ=="
    Private Const TRIAL_DAYS As Integer = 30
    Private Shared expireDate As DateTime
    Private Shared phase As RegistrationPhase = RegistrationPhase.Initialize
    Private Shared frm As RegistrationForm = New RegistrationForm()

    Public Shared Function RequestRegistration() As Boolean
        If phase = RegistrationPhase.Registered Then
            ' When already registered, it asks before replacing the code, with No as the default
            ' button; answering No leaves everything unchanged.
            If MsgBox(String.Format(My.Resources.Message_AlreadyRegistered, My.Settings.RegistrationKeyCode), MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, Application.ProductName) = MsgBoxResult.No Then
                Return False
            End If
        End If
       
        frm.RegistrationCodeTextBox.Text = My.Settings.RegistrationKeyCode
        ' Pre-selects the saved code so that typing replaces it.
        If frm.RegistrationCodeTextBox.Text <> "" Then
            frm.RegistrationCodeTextBox.SelectionStart = 0
            frm.RegistrationCodeTextBox.SelectionLength = frm.RegistrationCodeTextBox.Text.Length
        End If

        frm.RegistrationCodeTextBox.Focus()
        If phase = RegistrationPhase.Trial Then
            frm.ExpireDateInfoText.Text = Format(expireDate, My.Resources.TEXT_EXPIRE_DATE_INFO)
        End If
        frm.ExpireDateInfoText.Visible = (phase = RegistrationPhase.Trial)
        ' Only an OK result changes phase and saves the entered text to settings.
        If frm.ShowDialog() = DialogResult.OK Then
            phase = RegistrationPhase.Registered
            My.Settings.RegistrationKeyCode = frm.RegistrationCodeTextBox.Text
            My.Settings.Save()
            Return True
        End If
        Return False
    End Function
    Public Shared Function DoesBlock() As Boolean
        If phase = RegistrationPhase.Initialize Then
            init()
        End If
        If phase = RegistrationPhase.Registered Then
            Return False
        End If
        If phase = RegistrationPhase.Trial Then
            ' Once now reaches expireDate, the phase becomes Expired and stays so for the session,
            ' so later calls show the message again.
            If DateTime.Now < expireDate Then
                Return False
            End If
            phase = RegistrationPhase.Expired
        End If
        ' Reached from Expired: registering in the dialog unblocks, and cancelling blocks.
        MsgBox(My.Resources.Message_TrialExpired, MsgBoxStyle.Information, Application.ProductName)
        If RequestRegistration() Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Leaves phase Registered, Trial (with expireDate set) or Expired. The first start stores
    ''' today in doi as the start of the trial.
    ''' </summary>
    Private Shared Sub init()
        If Registration.ValidateRegistrationCode(My.Settings.RegistrationKeyCode) = Registration.ValidationResult.Valid Then
            phase = RegistrationPhase.Registered
            Return
        End If

        ' ini holds one of two fixed strings. On the first start, the encoded current time is
        ' stored in doi and saved at once, so later starts count from it. Any other ini value
        ' counts as expired.
        If My.Settings.ini = NOTYET_INI Then
            My.Settings.doi = Registration.date_enc(DateTime.Now)
            My.Settings.ini = DONE_INI
            My.Settings.Save()
        ElseIf My.Settings.ini <> DONE_INI Then
            phase = RegistrationPhase.Expired
            Return
        End If

        Dim startDate As Date
        If Not Registration.date_dec(My.Settings.doi, startDate) Then
            phase = RegistrationPhase.Expired
            Return
        End If
        ' Example: a start at 10:00 on day 0 expires at 10:00 on day 30.
        expireDate = startDate.AddDays(TRIAL_DAYS)
        phase = RegistrationPhase.Trial
    End Sub
    Public Enum RegistrationPhase
        Initialize
        Trial
        Expired
        Registered
    End Enum
End Class
