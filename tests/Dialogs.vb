Imports System.Reflection

''' <summary>
''' Answers the modal windows that an action opens, as a user would. A timer on the calling thread
''' hands each newly shown form to answer; the text of a message box (Mono's MessageBoxForm keeps it in
''' msgbox_text) goes to Messages first.
''' </summary>
Friend Class Dialogs
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly seen As New HashSet(Of Form)

    Public Sub Run(ByVal action As Action, ByVal answer As Action(Of Form))
        ' A dialog object may be shown again by a later action, so only the windows open now count as seen.
        seen.Clear()
        For Each f As Form In Application.OpenForms
            If f.Visible Then seen.Add(f)
        Next
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub() AnswerNewForms(answer)
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>Lets the form's timers and posted work run for a while, as they do while a user waits.</summary>
    Public Shared Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Sub AnswerNewForms(ByVal answer As Action(Of Form))
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' A dialog counts once its modal loop runs; closing it before then would dispose it.
            If Not f.Visible OrElse Not f.Modal OrElse Not seen.Add(f) Then Continue For
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then Messages.Add(CStr(text.GetValue(f)))
            ' Posted, so that a dialog the answer opens in turn gets its own ticks.
            f.BeginInvoke(answer, f)
        Next
    End Sub

    ''' <summary>
    ''' Fills a dialog, then presses its button named or labelled key. Any other window, such as a
    ''' message box after it, is closed.
    ''' </summary>
    Public Shared Sub Press(ByVal f As Form, ByVal key As String, ByVal fill As Action)
        Dim button As Button = Find(Of Button)(f, key)
        If button Is Nothing Then
            f.Close()
            Return
        End If
        fill()
        button.PerformClick()
    End Sub

    ''' <summary>The first control of type T under parent whose Text or Name is key, or Nothing.</summary>
    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal key As String) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (c.Text = key OrElse c.Name = key) Then Return CType(c, T)
            Dim inner As T = Find(Of T)(c, key)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Class
