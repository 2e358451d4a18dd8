' Numeric text box that keeps a committed HoldValue inside LowerLimit..UpperLimit and reports it
' through ValueChanged. OnTextChanged parses and clamps each edit, colors the box and restarts a
' timer. The timer tick, Enter or losing focus then commits the value through triggerAction, and
' RefreshHoldValue rewrites the text from the committed value. The flags suppressTrigger,
' immediateAction and ignoreOnTextChange are set around Text writes made by code, so OnTextChanged
' commits silently, commits at once, or skips entirely.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

Public Class LimitedNumericInputBox
    Inherits NumericInputBox
    Public Event ValueChanged(ByVal value As Double)
    ''' <summary>
    ''' Text is written first with suppressTrigger set, so OnTextChanged commits without raising
    ''' ValueChanged; HoldValue is then set to the exact value, keeping full precision rather than
    ''' the number parsed back from the formatted text.
    ''' </summary>
    Public Sub SetValueWithoutTrigger(ByVal value As Double)
        suppressTrigger = True
        Try
            MyBase.Text = NumberFormatUtils.FormatDouble(value, formatLength)
            m_HoldValue = value
        Finally
            suppressTrigger = False
        End Try
    End Sub
    Public Overrides Property MaxLength() As Integer
        Get
            Return MyBase.MaxLength
        End Get
        Set(ByVal value As Integer)
            MyBase.MaxLength = value
            formatLength = value
            ' The format length follows MaxLength but never exceeds what FormatDouble supports.
            If value > NumberFormatUtils.FORMAT_DOUBLE_MAX_SUPPORT_LENGTH Then
                formatLength = NumberFormatUtils.FORMAT_DOUBLE_MAX_SUPPORT_LENGTH
            End If
        End Set
    End Property

    <DefaultValue(Double.NegativeInfinity)> _
    Public Property LowerLimit() As Double
        Get
            Return m_LowerLimit
        End Get
        Set(ByVal value As Double)
            m_LowerLimit = value
            Try
                ' shownLowerLimit is the limit as it reads after formatting. A parse failure
                ' falls back to the raw limit.
                shownLowerLimit = Double.Parse(NumberFormatUtils.FormatDouble(m_LowerLimit, formatLength))
            Catch ex As Exception
                shownLowerLimit = m_LowerLimit
            End Try
            ' Raising the limit above the held value pulls it up. With an empty box only HoldValue
            ' moves; otherwise the formatted limit is written with immediateAction set, so
            ' OnTextChanged commits it and raises ValueChanged without waiting for the timer.
            ' Example: hold 0, non-empty text, LowerLimit = 5 gives ValueChanged(5).
            If m_HoldValue < shownLowerLimit Then
                If Me.Text = String.Empty Then
                    m_HoldValue = value
                Else
                    immediateAction = True
                    Try
                        Me.Text = NumberFormatUtils.FormatDouble(shownLowerLimit, formatLength)
                    Finally
                        immediateAction = False
                    End Try
                End If
            End If
        End Set
    End Property
    Private m_LowerLimit As Double = Double.NegativeInfinity

    <DefaultValue(Double.PositiveInfinity)> _
    Public Property UpperLimit() As Double
        Get
            Return m_UpperLimit
        End Get
        Set(ByVal value As Double)
            m_UpperLimit = value
            Try
                shownUpperLimit = Double.Parse(NumberFormatUtils.FormatDouble(m_UpperLimit, formatLength))
            Catch ex As Exception
                shownUpperLimit = m_UpperLimit
            End Try
            If shownUpperLimit < m_HoldValue Then
                If Me.Text = String.Empty Then
                    m_HoldValue = value
                Else
                    immediateAction = True
                    Try
                        Me.Text = NumberFormatUtils.FormatDouble(shownUpperLimit, formatLength)
                    Finally
                        immediateAction = False
                    End Try
                End If
            End If
        End Set
    End Property
    Private m_UpperLimit As Double = Double.PositiveInfinity

    ''' <summary>
    ''' Clamped value parsed from the latest text change, which triggerAction commits;
    ''' Double.TryParse leaves 0 here on failure, but the timer is stopped in that case, so nothing
    ''' commits it.
    ''' </summary>
    Private tmpValue As Double
    ''' <summary>
    ''' Last committed value; it changes only in triggerAction, SetValueWithoutTrigger, a suppressed
    ''' text change, or a limit setter on an empty box.
    ''' </summary>
    Private m_HoldValue As Double
    Private formatLength As Integer = NumberFormatUtils.FORMAT_DOUBLE_MAX_SUPPORT_LENGTH
    Private shownLowerLimit As Double = Double.NegativeInfinity
    Private shownUpperLimit As Double = Double.PositiveInfinity

    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            m_NormalColor = value
        End Set
    End Property
    Private m_NormalColor As Color = Color.White

    Public Property AbnormalColor() As Color
        Get
            Return m_AbnormalColor
        End Get
        Set(ByVal value As Color)
            m_AbnormalColor = value
        End Set
    End Property
    Private m_AbnormalColor As Color = Color.Pink

    Public ReadOnly Property HoldValue() As Double
        Get
            Return m_HoldValue
        End Get
    End Property

    Private WithEvents actionTrigger As New System.Windows.Forms.Timer
    <DefaultValue(300)> _
    Public Property TriggerPeriod() As Integer
        Get
            Return actionTrigger.Interval
        End Get
        Set(ByVal value As Integer)
            actionTrigger.Interval = value
        End Set
    End Property

    Private suppressTrigger, immediateAction, ignoreOnTextChange As Boolean

    Public Sub New()
        actionTrigger.Interval = 300
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            RefreshHoldValue()
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Commits a pending timer value at once, then rewrites the text from HoldValue; when nothing
    ''' is pending, unparseable or stale text is reverted to the last committed value.
    ''' </summary>
    Private Sub RefreshHoldValue()
        If actionTrigger.Enabled Then
            actionTrigger.Stop()
            triggerAction()
        End If
        ' ignoreOnTextChange makes OnTextChanged return before the base call, so neither the clamp
        ' logic nor TextChanged subscribers see this rewrite.
        ignoreOnTextChange = True
        Try
            MyBase.Text = NumberFormatUtils.FormatDouble(m_HoldValue, formatLength)
        Catch ex As Exception
            MyBase.Text = m_HoldValue.ToString()
        Finally
            ignoreOnTextChange = False
        End Try
        Me.BackColor = m_NormalColor
        Me.SelectAll()
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        RefreshHoldValue()
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        Me.SelectAll()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        If ignoreOnTextChange Then
            Return
        End If

        MyBase.OnTextChanged(e)
        ' Stopping and restarting on each edit debounces input, so ValueChanged fires
        ' TriggerPeriod ms after the last keystroke; on a parse failure the timer stays stopped
        ' and HoldValue is kept.
        actionTrigger.Stop()
        Dim valid As Boolean
        If Double.TryParse(Me.Text, tmpValue) Then
            ' Shown limits are tested before the range checks, so typing a limit exactly as
            ' displayed is valid and maps to the raw limit, even when rounding put the displayed
            ' number just outside the range.
            If tmpValue = shownLowerLimit Then
                tmpValue = m_LowerLimit
                valid = True
            ElseIf tmpValue = shownUpperLimit Then
                tmpValue = m_UpperLimit
                valid = True
            ElseIf tmpValue < m_LowerLimit Then
                tmpValue = m_LowerLimit
                valid = False
            ElseIf m_UpperLimit < tmpValue Then
                tmpValue = m_UpperLimit
                valid = False
            Else
                valid = True
            End If
            ' A value equal to HoldValue commits nothing, so retyping the current value raises no
            ' event.
            If tmpValue <> m_HoldValue Then
                If suppressTrigger Then
                    m_HoldValue = tmpValue
                ElseIf immediateAction Then
                    triggerAction()
                Else
                    actionTrigger.Start()
                End If
            End If
        Else
            valid = False
        End If
        If valid Then
            Me.BackColor = m_NormalColor
        ElseIf Me.Focused Then
            Me.BackColor = m_AbnormalColor
        Else
            Me.BackColor = m_NormalColor
        End If
    End Sub
    Private Sub actionTrigger_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles actionTrigger.Tick
        ' A Windows Forms timer keeps ticking until stopped, so it is stopped here to fire once
        ' per pause in typing.
        actionTrigger.Stop()
        triggerAction()
    End Sub
    Private Sub triggerAction()
        m_HoldValue = tmpValue
        RaiseEvent ValueChanged(m_HoldValue)
    End Sub
End Class
