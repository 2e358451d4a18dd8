''' <summary>
''' Lets the user choose how collating is confirmed, preselecting the saved setting and exposing the
''' pick through the public ConfirmCollate field after OK.
''' </summary>
Public Class ConfirmCollateConfigDialog

    ''' <summary>
    ''' Stays -1 unless OK is clicked with list index 0 to 2 selected, so callers can detect that no
    ''' choice was made.
    ''' </summary>
    Public ConfirmCollate As ConfirmCollateEnum.ConfirmCollate = CType(-1, ConfirmCollateEnum.ConfirmCollate)

    Private Sub ConfirmCollateConfigDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A saved value outside the list's range leaves nothing preselected.
        If 0 <= CInt(My.Settings.ConfirmCollate) AndAlso _
               CInt(My.Settings.ConfirmCollate) < Me.ConfirmTypeList.Items.Count Then

            Me.ConfirmTypeList.SelectedIndex = CInt(My.Settings.ConfirmCollate)
        End If
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        If 0 <= Me.ConfirmTypeList.SelectedIndex AndAlso _
               Me.ConfirmTypeList.SelectedIndex <= 2 Then

            Me.ConfirmCollate = CType(Me.ConfirmTypeList.SelectedIndex, ConfirmCollateEnum.ConfirmCollate)

        End If
    End Sub
End Class
