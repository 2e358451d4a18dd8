' Text box that lets through only keystrokes and pastes that leave text parsing as a number,
' allowing negatives and fractions only when each is enabled. OnKeyPress and the paste check in
' OnKeyDown build the text the edit would produce and ask InvalidInput whether to reject it.
' Digits and backspace pass without that check, and other characters are dropped.
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class NumericInputBox
    Inherits TextBox
    Public Sub New()
    End Sub

    <DefaultValue(False)> _
    Public Property AcceptNegative() As Boolean
        Get
            Return m_AcceptNegative
        End Get
        Set(ByVal value As Boolean)
            m_AcceptNegative = value
        End Set
    End Property
    Private m_AcceptNegative As Boolean

    <DefaultValue(False)> _
    Public Property AcceptFraction() As Boolean
        Get
            Return m_AcceptFraction
        End Get
        Set(ByVal value As Boolean)
            m_AcceptFraction = value
        End Set
    End Property
    Private m_AcceptFraction As Boolean

    Protected Overrides Function CreateControlsInstance() As System.Windows.Forms.Control.ControlCollection
        Me.ImeMode = ImeMode.Disable
        Return MyBase.CreateControlsInstance()
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Ctrl+V and Shift+Insert have their key suppressed when the clipboard text would not
        ' leave a valid number.
        If My.Computer.Keyboard.CtrlKeyDown AndAlso e.KeyCode = Keys.V Then
            e.SuppressKeyPress = InvalidPaste()
        ElseIf My.Computer.Keyboard.ShiftKeyDown AndAlso e.KeyCode = Keys.Insert Then
            e.SuppressKeyPress = InvalidPaste()
        End If
    End Sub

    ''' <summary>
    ''' Rejects the paste when the clipboard holds no text or when inserting it at the caret would
    ''' not give a valid number.
    ''' </summary>
    Private Function InvalidPaste() As Boolean
        Dim dataO = Clipboard.GetDataObject()
        If dataO.GetDataPresent(DataFormats.Text) Then
            Dim value As String = dataO.GetData(DataFormats.Text, True)
            If value IsNot Nothing Then
                Return InvalidInput(value)
            End If
        End If
        Return True
    End Function
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' Any character typed while Ctrl is held passes unfiltered.
        If My.Computer.Keyboard.CtrlKeyDown Then Exit Sub
        Select Case e.KeyChar
            Case VK_BACK
                ' バックスペースキー
            Case "-"
                e.Handled = InvalidInput(e.KeyChar)
            Case ".", "e"
                e.Handled = InvalidInput(e.KeyChar)
            Case Else
                ' Digits are accepted without checking the resulting text; every other unlisted
                ' character is dropped.
                If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Function InvalidInput(ByVal addText As String) As Boolean
        ' Text as it would read after the selection is replaced by addText; for example, text "12"
        ' with the caret at 1, no selection and addText "." gives "1.2".
        Dim newText = MyBase.Text.Substring(0, MyBase.SelectionStart) + addText + MyBase.Text.Substring(MyBase.SelectionStart + MyBase.SelectionLength)
        ' A trailing "-", "." or "e" is completed with "1", so partial input such as "-" or "1e"
        ' is tested as "-1" or "1e1".
        Dim lc = newText.Substring(newText.Length - 1, 1)
        Select Case lc
            Case "-", ".", "e"
                newText &= "1"
        End Select
        ' With fractions allowed the text must parse as Double, otherwise as Integer, and
        ' negatives are then rejected unless AcceptNegative is set; for example, "1.2" with
        ' AcceptFraction False fails Integer.TryParse and is rejected.
        If AcceptFraction Then
            Dim f As Double
            If Double.TryParse(newText, f) Then
                If m_AcceptNegative Then
                    Return False
                Else
                    Return f < 0
                End If
            Else
                Return True
            End If
        Else
            Dim i As Integer
            If Integer.TryParse(newText, i) Then
                If m_AcceptNegative Then
                    Return False
                Else
                    Return i < 0
                End If
            Else
                Return True
            End If
        End If
    End Function

    Private Const VK_BACK As Char = ChrW(8)
End Class
