Imports System.Drawing.Printing
Imports System.IO
Imports wrap_printer

''' <summary>
''' Every test class joins the UI collection, so xUnit never runs these tests beside the others that
''' share the main window, the settings and the trial state.
''' </summary>
<Collection("UI")>
Public Class FormTests
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so Messages gathers the message texts of one
    ''' test only, across all its Run calls.
    ''' </summary>
    Private ReadOnly dialogs As New Dialogs()
    ''' <summary>
    ''' Set by ShowMainForm, which each test must call before the helpers below, since they all work
    ''' through this field.
    ''' </summary>
    Private form As WrapPrintForm

    ''' <summary>The main window as the program creates and shows it, on the test's own thread.</summary>
    Private Sub ShowMainForm()
        ' The My.Forms default instance is made anew once the last one is disposed, so each test
        ' gets a fresh window after the previous test closed its own.
        form = wrap_printer.My.MyProject.Forms.WrapPrintForm
        ' Showing under Run closes any modal window that the start opens, so the test cannot hang
        ' on it; its text still lands in Messages.
        dialogs.Run(AddressOf form.Show, Sub(f) f.Close())
    End Sub

    ''' <summary>A 6000 x 400 image, red on the left half and blue on the right, as a PNG file.</summary>
    Private Shared Function LongImageFile() As String
        ' A fixed temp path, overwritten on each call; the name without its extension becomes the
        ' window title, which the open test checks as "wrap_long".
        Dim file As String = Path.Combine(Path.GetTempPath(), "wrap_long.png")
        ' A strip 15 times wider than tall, so it must be wrapped into several frames and sheets.
        Using img As New Bitmap(6000, 400)
            Using g As Graphics = Graphics.FromImage(img)
                g.FillRectangle(Brushes.Red, 0, 0, 3000, 400)
                g.FillRectangle(Brushes.Blue, 3000, 0, 3000, 400)
            End Using
            ' A real PNG, unlike the text file with the same extension that the open test expects
            ' to be refused.
            img.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>Picks file in the image dialog opened by the 画像設定... button.</summary>
    Private Sub OpenImage(ByVal file As String)
        ' The file name goes into the one combo box whose type is exactly ComboBox and whose style
        ' is DropDown; Single fails the test if there are none or several. A later window without
        ' an Open button, such as the refusal message, is simply closed.
        dialogs.Run(AddressOf form.ImageSetupButton.PerformClick, _
            Sub(f) Dialogs.Press(f, "Open", _
                Sub() f.Controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file))
    End Sub

    ''' <summary>Types text into a box and waits for the box to raise its change.</summary>
    Private Shared Sub Type(ByVal box As LimitedNumericInputBox, ByVal text As String)
        box.Text = text
        ' Setting Text alone is not enough: the wait lets the form's timers and posted work carry
        ' the new value to the form before the test asserts.
        Dialogs.Pump(600)
    End Sub

    <Fact>
    Public Sub Start_OpensMainWindowAndQuitClosesIt()
        ShowMainForm()
        ' No message box was shown while starting.
        Assert.Empty(dialogs.Messages)
        Assert.Equal({"ファイル(&F)", "ツール(&T)", "ヘルプ(&H)"}, _
                     form.WrapPrinterMenuStrip.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
        ' The label ends with the unit chosen at start, either mm or inch.
        Assert.Matches("^オーバーラップ\((mm|inch)\):$", form.OverlapWidthLabel.Text)

        form.QuitToolStripMenuItem.PerformClick()

        ' Quit must dispose the window, not just hide it.
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub OpenImage_ListsLayoutsAndRefusesOtherFiles()
        ShowMainForm()
        Dim notImage As String = Path.Combine(Path.GetTempPath(), "wrap_not_image.png")
        ' A text file with an image extension, so the name alone cannot pass it as an image.
        File.WriteAllText(notImage, "text")
        OpenImage(notImage)
        ' Exactly one message, the refusal, and printing stays off.
        Assert.Equal({wrap_printer.My.Resources.Message_ImageCantOpen}, dialogs.Messages)
        Assert.False(form.PrintButton.Enabled)

        OpenImage(LongImageFile())

        Assert.Equal("wrap_long", form.Text)
        Assert.True(form.PrintButton.Enabled)
        Assert.True(form.PrintOptionCombo.Items.Count > 1)
        ' Index 0 is the entry the form selects after a manual edit (see the edit test), so the
        ' first computed layout sits at index 1 and is picked on load.
        Assert.Equal(1, form.PrintOptionCombo.SelectedIndex)
        ' Each list item wraps its WrapPrintContext; GetParam hands it back.
        Dim first As WrapPrintContext = CType(form.PrintOptionCombo.SelectedItem, ItemSelectedCallback(Of WrapPrintContext)).GetParam()
        Assert.Equal(first.PageCount, form.PageCountInput.HoldValue)
        Assert.Equal(first.PageCount, form.WrapPrinter.GetPrintableMaxPage())
        form.Close()
    End Sub

    <Fact>
    Public Sub ChooseLayout_SetsCountsAndFreeKeepsThem()
        ShowMainForm()
        OpenImage(LongImageFile())
        Dim last As Integer = form.PrintOptionCombo.Items.Count - 1
        Dim chosen As WrapPrintContext = CType(form.PrintOptionCombo.Items(last), ItemSelectedCallback(Of WrapPrintContext)).GetParam()

        ' Selecting an item runs its callback, which copies the counts to the inputs and the
        ' printer.
        form.PrintOptionCombo.SelectedIndex = last

        Assert.Equal(chosen.PageCount, form.PageCountInput.HoldValue)
        Assert.Equal(chosen.SplitCount, form.SplitCountInput.HoldValue)
        ' FrameCount is a Double and may be fractional, so it is compared to three decimals.
        Assert.Equal(chosen.FrameCount, form.FrameCountInput.HoldValue, 3)
        Assert.Equal(chosen.PageCount, form.WrapPrinter.GetContext().PageCount)

        ' Going back to index 0 must leave the chosen layout in place.
        form.PrintOptionCombo.SelectedIndex = 0

        Assert.Equal(chosen.PageCount, form.WrapPrinter.GetContext().PageCount)
        Assert.Equal(chosen.FrameCount, form.WrapPrinter.GetContext().FrameCount, 3)
        form.Close()
    End Sub

    <Fact>
    Public Sub EditLayout_TooSmallFractionTurnsYellowAndEnterRestores()
        ShowMainForm()
        OpenImage(LongImageFile())
        Type(form.OverlapWidthInput, "5")
        ' With a held frame count of 4.3, whole is 3 and the box gets "3.01", a fraction of 0.01
        ' over a whole frame.
        Dim whole As Integer = CInt(Math.Floor(form.FrameCountInput.HoldValue)) - 1

        Type(form.FrameCountInput, whole & ".01")

        Assert.Equal(Color.Yellow, form.FrameCountInput.BackColor)
        ' The edit moves the combo to index 0.
        Assert.Equal(0, form.PrintOptionCombo.SelectedIndex)
        ' OnKeyDown is protected, so Enter is delivered through reflection, needing no focus or
        ' keyboard.
        GetType(LimitedNumericInputBox).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(form.FrameCountInput, {New KeyEventArgs(Keys.Enter)})
        ' Enter drops the small fraction: "3.01" becomes "3", the normal colour returns and the
        ' printer holds 3 frames.
        Assert.Equal(whole.ToString(), form.FrameCountInput.Text)
        Assert.Equal(form.FrameCountInput.NormalColor, form.FrameCountInput.BackColor)
        Assert.Equal(whole, form.WrapPrinter.GetFrameCount())
        form.Close()
    End Sub

    <Fact>
    Public Sub PageSetup_AppliesPaperAndWarnsOfShortMargins()
        ShowMainForm()
        OpenImage(LongImageFile())
        Dim landscapeBounds As Rectangle = form.WrapPrinter.GetPrintBounds()

        ' The OK button is found by its control name, after the portrait option is chosen and all
        ' four margin boxes are set to 0; the margin warning shown after it is recorded and
        ' closed.
        dialogs.Run(AddressOf form.PageSetupButton.PerformClick, _
            Sub(f) Dialogs.Press(f, "button_ok", _
                Sub()
                    Dialogs.Find(Of RadioButton)(f, "radio_portrait").Checked = True
                    For Each side As String In {"left", "right", "top", "bottom"}
                        Dialogs.Find(Of TextBox)(f, "textbox_" & side).Text = "0"
                    Next
                End Sub))

        Dim settings As PageSettings = form.PrintDoc.DefaultPageSettings
        Assert.False(settings.Landscape)
        Assert.Equal(0, settings.Margins.Left)
        Dim portraitBounds As Rectangle = form.WrapPrinter.GetPrintBounds()
        ' With zero margins the print area starts at the origin and covers the whole sheet.
        Assert.Equal(New Rectangle(0, 0, settings.Bounds.Width, settings.Bounds.Height), portraitBounds)
        Assert.NotEqual(landscapeBounds, portraitBounds)
        ' The change of paper picks the first computed layout again.
        Assert.Equal(1, form.PrintOptionCombo.SelectedIndex)
        ' Single demands exactly one message, the warning; it names the right side among the
        ' margins too small for the printer.
        Dim warning As String = dialogs.Messages.Single()
        Assert.Contains(wrap_printer.My.Resources.Label_Right, warning)
        form.Close()
    End Sub

    Private Shared Function MarginText(ByVal hundredths As Integer) As String
        ' Formats margins as the confirmation message shows them, in the unit chosen at start;
        ' "0.##" keeps at most two decimals and drops trailing zeros, so 2.50 prints as 2.5 and
        ' 3.00 as 3.
        If ScaleUtils.IsMetricAtStartup Then Return Format(ScaleUtils.MItoMM(hundredths), "0.##")
        Return Format(ScaleUtils.MItoI(hundredths), "0.##")
    End Function

    <Fact>
    Public Sub MinimizeMargins_ConfirmsAndAppliesTheSmallestMargins()
        ShowMainForm()
        OpenImage(LongImageFile())
        Dim before As Rectangle = form.WrapPrinter.GetPrintBounds()

        ' OK accepts the confirmation; its text is already in Messages.
        dialogs.Run(AddressOf form.MinimizeMarginToolStripMenuItem.PerformClick, Sub(f) f.DialogResult = DialogResult.OK)

        Dim m As Margins = form.PrintDoc.DefaultPageSettings.Margins
        Dim unit As String = If(ScaleUtils.IsMetricAtStartup, wrap_printer.My.Resources.Unit_MM, wrap_printer.My.Resources.Unit_INCH)
        ' The expected text is built from the margins actually applied, so the test does not
        ' depend on a given printer's minimums.
        Assert.Equal({String.Format(wrap_printer.My.Resources.Message_Confirm_Minimize_Margin, unit, _
                                    MarginText(m.Left), MarginText(m.Right), MarginText(m.Top), MarginText(m.Bottom))}, _
                     dialogs.Messages)
        Assert.NotEqual(before, form.WrapPrinter.GetPrintBounds())
        form.Close()
    End Sub

    ''' <summary>The pages of the PDF that the cups-pdf printer writes after since, waiting for it.</summary>
    Private Shared Function PrintedPages(ByVal since As Date) As Integer
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Up to 300 polls of about 100 ms each, so about 30 seconds, before giving up with 0.
        For i As Integer = 1 To 300
            Dim pdf As FileInfo = Nothing
            If Directory.Exists(folder) Then
                ' Only a PDF written at or after since counts, so files from earlier runs are
                ' ignored.
                pdf = New DirectoryInfo(folder).GetFiles("*.pdf").FirstOrDefault(Function(p) p.LastWriteTime >= since)
            End If
            If pdf IsNot Nothing AndAlso pdf.Length > 0 Then
                ' A file that is already growing may be unfinished, so the writer gets half a
                ' second more before it is read.
                System.Threading.Thread.Sleep(500)
                Dim text As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf.FullName))
                ' Counts the page objects; the [^s] leaves out the /Pages tree node.
                Return System.Text.RegularExpressions.Regex.Matches(text, "/Type\s*/Page[^s]").Count
            End If
            System.Threading.Thread.Sleep(100)
        Next
        Return 0
    End Function

    ''' <summary>Prints with the 印刷... button: copies in the print dialog, answer to any question after it.</summary>
    Private Sub PrintWith(ByVal copies As Integer, ByVal answer As DialogResult)
        dialogs.Run(AddressOf form.PrintButton.PerformClick, _
            Sub(f)
                ' The print dialog is told apart by a NumericUpDown whose Text is "1", the
                ' starting copy count; any other window gets answer.
                Dim copiesBox As NumericUpDown = Dialogs.Find(Of NumericUpDown)(f, "1")
                If copiesBox Is Nothing Then
                    f.DialogResult = answer
                    Return
                End If
                copiesBox.Value = copies
                Dialogs.Find(Of Button)(f, "OK").PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub Print_WritesEverySheetAndAsksAboutCollation()
        ShowMainForm()
        wrap_printer.My.MySettings.Default.ConfirmCollate = ConfirmCollateEnum.ConfirmCollate.Auto
        OpenImage(LongImageFile())
        form.PrintOptionCombo.SelectedIndex = form.PrintOptionCombo.Items.Count - 1
        ' One second back, so a file time rounded down still counts as after the print.
        Dim since As Date = Date.Now.AddSeconds(-1)

        PrintWith(1, DialogResult.OK)

        Assert.Empty(dialogs.Messages)
        ' One copy asks nothing and writes exactly the printable sheets.
        Assert.Equal(form.WrapPrinter.GetPrintableMaxPage(), PrintedPages(since))

        ' Two copies raise the collation question under Auto; Cancel ends that print.
        PrintWith(2, DialogResult.Cancel)

        Assert.Equal({wrap_printer.My.Resources.Message_ConfirmCollate}, dialogs.Messages)

        ' A frame count of 0 leaves no printable sheet, so printing shows that message instead.
        Type(form.FrameCountInput, "0")
        PrintWith(1, DialogResult.OK)

        Assert.Equal(wrap_printer.My.Resources.Message_NoPrintablePage, dialogs.Messages.Last())
        form.Close()
    End Sub

    <Fact>
    Public Sub CollateSetting_IsSavedAndUsedByTheNextPrint()
        ' The option is turned on only while the window is built and put back in Finally, so later
        ' tests start with it off; the check below shows the item stays available afterwards.
        wrap_printer.My.MySettings.Default("EnableConfirmCollateOption") = True
        Try
            ShowMainForm()
        Finally
            wrap_printer.My.MySettings.Default("EnableConfirmCollateOption") = False
        End Try
        OpenImage(LongImageFile())
        Assert.True(form.ConfirmCollateOptionToolStripMenuItem.Available)

        dialogs.Run(AddressOf form.ConfirmCollateOptionToolStripMenuItem.PerformClick, _
            Sub(f)
                Dim dlg As ConfirmCollateConfigDialog = CType(f, ConfirmCollateConfigDialog)
                ' Relies on the list order matching the enum, so the value No is also its index.
                dlg.ConfirmTypeList.SelectedIndex = ConfirmCollateEnum.ConfirmCollate.No
                dlg.OKBtn.PerformClick()
            End Sub)

        ' Pressing OK saves the choice to the settings.
        Assert.Equal(ConfirmCollateEnum.ConfirmCollate.No, wrap_printer.My.MySettings.Default.ConfirmCollate)
        Dim since As Date = Date.Now.AddSeconds(-1)
        PrintWith(2, DialogResult.Cancel)
        ' With No saved, two copies print without asking.
        Assert.Empty(dialogs.Messages)
        Assert.True(PrintedPages(since) > 0)
        form.Close()
    End Sub
End Class
