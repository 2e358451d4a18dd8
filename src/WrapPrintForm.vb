' Hosts the main window that loads an image and prints it through the WrapPrinter control, using
' page count, split count, frame count and overlap settings taken either from a computed preset in
' the combo or from the user's own edits. In Free mode each edit goes to WrapPrinter; the form
' then reads back the corrected values and new upper limits and writes them into the inputs
' without raising their change events. The insideDealing flag is the shared guard for this,
' because every handler returns early while it is set. The mode field records whether the values
' came from a preset (OptionSelect) or from edits, and the first manual edit moves the combo off
' the preset. Page setup, margin checks and printing all feed the page settings back through
' SetPageSettings, which rebuilds the preset list.
Imports System.Drawing.Printing
Imports wrap_printer.WrapPrintContext

Public Class WrapPrintForm
    Public Enum SettingMode
        Free
        Interlocking
        OptionSelect
    End Enum

    'Margin format in Messages is decided to MM:0.## INCH:0.##
    '(when original value is 7.94 millimeters, the value in message will be 7.94 because 7.94/2.54 = 3.125(exactly))
    '                            INCH:0.## not INCH:0.0## (when original value is 0.125 inch, the value in message will be 3.18 because 0.125*2.54 = 3.175 then Round(3.175) = 3.18)
    'But when original value of millimeter is too large(due to MItoMM()'s numeric error), the message value shows extra decimal point number.
    Private Const MARGIN_FORMAT_IN_MESSAGE As String = "0.##"

    Public Sub New()
        ' Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Private defaultTrace As New System.Diagnostics.TraceSource("DefaultSource")

    ''' <summary>
    ''' Starts as OptionSelect, so once an image is loaded ReconstructPrintOption picks a preset
    ''' through AutoSelectPrintOption rather than keeping a manual mode.
    ''' </summary>
    Private mode As SettingMode = SettingMode.OptionSelect
    'オーバーヘッド削減用
    'コンボで選択可能なパターンのため
    '毎回new ItemSelectedCallback<SettingMode>～をしていると圧迫するため
    Private item_mode_free As New ItemSelectedCallback(Of SettingMode) _
        (SettingMode.Free, AddressOf ChangeSettingMode, AddressOf SettingModeToString)
    ''' <summary>
    ''' Each mode item is built once, so assigning one of these same instances to
    ''' PrintOptionCombo.SelectedItem matches by reference the entry that ReconstructPrintOption
    ''' added to Items.
    ''' </summary>
    Private item_mode_interlock As New ItemSelectedCallback(Of SettingMode) _
        (SettingMode.Interlocking, AddressOf ChangeSettingMode, AddressOf SettingModeToString)

    '画面の展開中はコントロール間での相互作用を発生させない
    Private insideDealing As Boolean = True
    'ユーザーが選択している印刷オプション(≠コンボで現在表示されている)
    Private lastSelectedPrintOption As WrapPrintContext
    'プリンターの最大ページ数=コピー枚数(非Collate)では印刷不要/Collateでは部数 の前回値
    'ダイアログでの設定値(PrinterSettings.ToPage    :Page単位)と
    '入力値(コントロールに指定された値  :Charactor単位)は異なるため
    'プリンター設定時に保持する 
    'NOTE:初期値0
    Private lastMaxPage As Integer

    ''' <summary>
    ''' Both fields are passed to WrapPrinter.SetFrameCount and read right after it. When the flag
    ''' is set, the frame count box holds a value the user must not keep, and
    ''' frameCountFallbackValue is what the Enter key or a focus loss writes back.
    ''' </summary>
    Private needToFallbackFrameCount As Boolean
    Private frameCountFallbackValue As Double

    ''' <summary>
    ''' Runs with insideDealing still True from its initializer, so control events raised while the
    ''' window is prepared are ignored. The outer Finally clears the flag even when the registration
    ''' check or an exception ends the method early.
    ''' </summary>
    Private Sub WrapPrintForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Try
            Try
                ' A blocking registration state ends the application before any printer or layout
                ' setup is done.
                If RegistrationChecker.DoesBlock() Then
                    Application.Exit()
                    Return
                End If

                ' The collate confirmation menu entries are hidden by default and appear only when
                ' this setting is on.
                If My.Settings.EnableConfirmCollateOption Then
                    Me.ConfirmCollateSplitMenuItem.Visible = True
                    Me.ConfirmCollateOptionToolStripMenuItem.Enabled = True
                    Me.ConfirmCollateOptionToolStripMenuItem.Visible = True
                End If

                ' The page setup dialog shows metric or inch units to match the unit chosen at
                ' startup, which is the same unit every overlap and margin conversion in this form
                ' uses.
                Me.PageSetupDlg.EnableMetric = ScaleUtils.IsMetricAtStartup

                'OriginAbltMarginだとPageSetupされた方向を反映してくれないっぽい
                'DefaultValueが常に20[mm/19.1[mm]という習性もいやらしい
                Me.PrintDoc.DefaultPageSettings.Landscape = True
                ' Landscape is set on both the document's page settings and the printer's default
                ' page settings before the document is handed to WrapPrinter, so both start in the
                ' same orientation.
                Me.PrintDoc.PrinterSettings.DefaultPageSettings.Landscape = True
                Me.WrapPrinter.SetPrintDocument(Me.PrintDoc)

                'ラベルが置き換わるため計算後にする
                Dim first_spacing As Integer = Me.FrameCountInput.Left - Me.FrameCountLabel.Right
                ' Both gaps are measured before the overlap label text is extended. Example: if
                ' the frame count label ends at 100 and its input starts at 108, the gap is 8.
                ' When the unit suffix widens the overlap label so that it ends at 130, the
                ' overlap input moves to 138, and the go-round check keeps its own original gap to
                ' the right of that input.
                Dim second_spacing As Integer = Me.GoRoundCheck.Left - Me.OverlapWidthInput.Right

                Dim unit_str As String

                If ScaleUtils.IsMetricAtStartup Then
                    unit_str = My.Resources.Unit_MM
                Else
                    unit_str = My.Resources.Unit_INCH
                End If

                Me.OverlapWidthLabel.Text &= "(" & unit_str & "):"

                Me.OverlapWidthInput.Left = Me.OverlapWidthLabel.Right + first_spacing
                Me.GoRoundCheck.Left = Me.OverlapWidthInput.Right + second_spacing
            Catch ex As System.Exception
                ' Any setup failure is logged and shown, and the application exits rather than run
                ' with a half-prepared form.
                Logger.CriticalLog(ex.ToString)
                MsgBox(My.Resources.Message_Exception_At_WrapPrintForm_Load, _
                       vbCritical, Application.ProductName)
                Application.Exit()
            End Try
        Finally
            insideDealing = False
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a user's pick to the chosen item's Selected method. Selections made while
    ''' insideDealing is set (for example by ModeChangeIfOptionSelected) are ignored, so they don't
    ''' re-apply a preset or mode.
    ''' </summary>
    Private Sub PrintOptionCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PrintOptionCombo.SelectedIndexChanged
        If insideDealing Then Return
        If PrintOptionCombo.SelectedItem Is Nothing Then Return

        If TypeOf PrintOptionCombo.SelectedItem Is ItemSelectedListener Then
            Dim selected As ItemSelectedListener = CType(PrintOptionCombo.SelectedItem, ItemSelectedListener)
            selected.Selected()
        End If
    End Sub

    '文字列抽出用
    Public Function SettingModeToString(ByVal st_mode As SettingMode) As String
        ' Supplies the display text for the mode items in the combo. Any value outside the three
        ' members falls back to the Unknown resource.
        Select Case st_mode
            Case SettingMode.Free
                Return My.Resources.SettingMode_Free
            Case SettingMode.Interlocking
                Return My.Resources.SettingMode_Interlocking
            Case SettingMode.OptionSelect
                Return My.Resources.SettingMode_OptionSelect
            Case Else
                Return My.Resources.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Given to item_mode_free and item_mode_interlock as their handler, so picking either entry
    ''' only records the mode and leaves WrapPrinter's values as they are.
    ''' </summary>
    Public Sub ChangeSettingMode(ByVal setMode As SettingMode)
        mode = setMode
    End Sub

    ''' <summary>
    ''' Handler for the preset items built in ReconstructPrintOption. It stores the context so
    ''' AutoSelectPrintOption can find the closest preset after the next rebuild. It then applies
    ''' the context and refreshes every limit and value, all under insideDealing so the input writes
    ''' don't come back as edits.
    ''' </summary>
    Public Sub PrintOptionSelected(ByVal context As WrapPrintContext)
        mode = SettingMode.OptionSelect

        lastSelectedPrintOption = context
        insideDealing = True
        Try
            WrapPrinter.SetContext(context)

            'メインコンテキストとして新規に設定されたコンテキストで
            'コントロールの挙動を決定
            Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
            ' Upper limits are set before the values, so the values written next are checked
            ' against limits that belong to the new context rather than to the previous one.
            PageCountInput.UpperLimit = maxSizes.PageCount
            SplitCountInput.UpperLimit = maxSizes.SplitCount
            FrameCountInput.UpperLimit = maxSizes.FrameCount
            SetMaxOverlapWidth(maxSizes.OverlapWidth)

            'WrapPrinter側で自動補正された値を取得し
            'コントロールに適用する
            Dim final As WrapPrintContext = WrapPrinter.GetContext()
            PageCountInput.SetValueWithoutTrigger(final.PageCount)
            SplitCountInput.SetValueWithoutTrigger(final.SplitCount)
            FrameCountInput.SetValueWithoutTrigger(final.FrameCount)
            SetOverlapWidth(CInt(final.OverlapWidth))
            GoRoundCheck.Checked = final.OverlapGoRound

            ' Refreshed last, because it reads the overlap HoldValue written just above.
            EnableGoRoundCheck()
        Finally
            insideDealing = False
        End Try
    End Sub

    ''' <summary>
    ''' Converts the integer overlap limit into the display unit chosen at startup before it becomes
    ''' the input's UpperLimit.
    ''' </summary>
    Private Sub SetMaxOverlapWidth(ByVal maxOverlap As Integer)
        Dim limit As Double
        If ScaleUtils.IsMetricAtStartup Then
            limit = ScaleUtils.MItoMM(maxOverlap)
        Else
            limit = ScaleUtils.MItoI(maxOverlap)
        End If
        OverlapWidthInput.UpperLimit = limit
    End Sub

    ''' <summary>
    ''' Rewrites the overlap box only when it is empty or when its current value, converted back to
    ''' integer units, differs from overlap. A box whose decimal value already converts to the same
    ''' integer is left alone, so rounding in the unit conversions doesn't replace what the user
    ''' typed.
    ''' </summary>
    Private Sub SetOverlapWidth(ByVal overlap As Integer)
        Dim must_reset As Boolean
        If OverlapWidthInput.Text = String.Empty Then
            must_reset = True
        Else
            Dim currentHoldValue As Integer
            If ScaleUtils.IsMetricAtStartup Then
                currentHoldValue = ScaleUtils.MMtoMI(OverlapWidthInput.HoldValue)
            Else
                currentHoldValue = ScaleUtils.ItoMI(OverlapWidthInput.HoldValue)
            End If
            must_reset = (currentHoldValue <> overlap)
        End If

        If must_reset Then
            Dim fix As Double
            If ScaleUtils.IsMetricAtStartup Then
                fix = ScaleUtils.MItoMM(overlap)
            Else
                fix = ScaleUtils.MItoI(overlap)
            End If
            OverlapWidthInput.SetValueWithoutTrigger(fix)
        End If
    End Sub

    ''' <summary>
    ''' Called by SetImage once an image has loaded, so that the settings and print commands are
    ''' usable only after an image is present.
    ''' </summary>
    Private Sub EnableControls()
        PrintOptionCombo.Enabled = True
        PageCountLabel.Enabled = True
        PageCountInput.Enabled = True
        SplitCountLabel.Enabled = True
        SplitCountInput.Enabled = True
        FrameCountLabel.Enabled = True
        FrameCountInput.Enabled = True
        OverlapWidthLabel.Enabled = True
        OverlapWidthInput.Enabled = True
        EnableGoRoundCheck()
        PrintButton.Enabled = True
        PrintToolStripMenuItem.Enabled = True
    End Sub
    ''' <summary>
    ''' The go-round option only makes sense with an overlap. With an overlap of 0, or with the
    ''' overlap input disabled, the check is disabled.
    ''' </summary>
    Private Sub EnableGoRoundCheck()
        GoRoundCheck.Enabled = OverlapWidthInput.Enabled AndAlso _
        (OverlapWidthInput.HoldValue > 0)
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from scratch: the Free entry first, then one entry per context from
    ''' LineUpInitialOptions for the current image size and print bounds. If GetImageSize fails,
    ''' only the Free entry remains and nothing is selected. The final selection is made while
    ''' insideDealing is clear, so it goes through SelectedIndexChanged like a user pick.
    ''' </summary>
    Private Sub ReconstructPrintOption()
        PrintOptionCombo.Items.Clear()

        PrintOptionCombo.Items.Add(item_mode_free)

        Dim width As Integer
        Dim height As Integer
        If Not WrapPrinter.GetImageSize(width, height) Then
            Return
        End If

        Dim print_area As Rectangle = WrapPrinter.GetPrintBounds()
        Dim useful_options As List(Of WrapPrintContext) = LineUpInitialOptions(width, height, print_area)
        For Each [option] As WrapPrintContext In useful_options
            ' Each preset entry is given PrintOptionSelected as its handler and Nothing for the
            ' text function.
            PrintOptionCombo.Items.Add(New ItemSelectedCallback(Of WrapPrintContext)([option], _
                AddressOf PrintOptionSelected, Nothing))
        Next

        Select Case mode
            Case SettingMode.Free
                PrintOptionCombo.SelectedItem = item_mode_free
            Case SettingMode.Interlocking
                PrintOptionCombo.SelectedItem = item_mode_interlock
            Case Else
                AutoSelectPrintOption()
        End Select
    End Sub

    ''' <summary>
    ''' Prepares the print dialog's page range from WrapPrinter's printable maximum, shows the
    ''' dialog, applies any paper change, and then prints after the no-page, paper-change and
    ''' collate checks pass.
    ''' </summary>
    Private Sub Print()
        If RegistrationChecker.DoesBlock() Then Return

        Dim current_max As Integer = WrapPrinter.GetPrintableMaxPage()
        Dim isNotPrintable As Boolean = (current_max = 0)

        ' With no printable page the dialog is still shown, but with a fixed 1 to 1 range and no
        ' file or page-range options. The warning follows only after the user confirms.
        If isNotPrintable Then
            Me.PrintDlg.AllowPrintToFile = False
            Me.PrintDlg.AllowSomePages = False

            Me.PrintDoc.PrinterSettings.MinimumPage = 1
            Me.PrintDoc.PrinterSettings.MaximumPage = 1
            Me.PrintDoc.PrinterSettings.PrintRange = PrintRange.AllPages
            Me.PrintDoc.PrinterSettings.FromPage = 1
            Me.PrintDoc.PrinterSettings.ToPage = 1
        Else
            Me.PrintDlg.AllowPrintToFile = True
            Me.PrintDlg.AllowSomePages = True

            Me.PrintDoc.PrinterSettings.MinimumPage = 1
            Me.PrintDoc.PrinterSettings.MaximumPage = current_max

            ' A range the user chose earlier is kept only while the maximum stays the same.
            ' Example: lastMaxPage starts at 0, so a first print with a maximum of 5 resets the
            ' range to 1 to 5. A later print with the same maximum keeps a chosen range such as 2
            ' to 3. A non-printable pass stores 0, so the next printable pass resets the range
            ' again.
            If Me.lastMaxPage <> current_max Then
                Me.PrintDoc.PrinterSettings.PrintRange = PrintRange.AllPages
                Me.PrintDoc.PrinterSettings.FromPage = 1
                Me.PrintDoc.PrinterSettings.ToPage = current_max
            End If
        End If
        Me.lastMaxPage = current_max

        Dim default_before As New BoundsAndMargins(Me.PrintDoc.DefaultPageSettings)
        Dim result As Boolean = (PrintDlg.ShowDialog = Windows.Forms.DialogResult.OK)

        Dim default_after As New BoundsAndMargins(Me.PrintDoc.DefaultPageSettings)
        ' BoundsAndMargins snapshots taken before and after the dialog show whether the dialog
        ' changed paper size, orientation or margins.
        Dim paper_changed As Boolean = Not default_after.Equals(default_before)

        ' This runs whether or not the dialog was confirmed, so a paper change made in a cancelled
        ' dialog is still passed to WrapPrinter and the preset list is rebuilt.
        If paper_changed Then
            ' WrapPrinter.Print() においても、ここでの
            ' Me.PrintDoc.DefaultPageSettingsに対する書き込みが行われるため
            ' WrapPrinter.Print()の失敗を誘発する。
            ' 逆に事前の更新ならば、Me.PrintDoc.DefaultPageSettings
            ' を設定しなおした画像としてWrapPrinter.Printは成功する。
            Me.SetPageSettings(Me.PrintDoc.DefaultPageSettings)
        End If

        If result Then
            If isNotPrintable Then
                MsgBox(My.Resources.Message_NoPrintablePage, MsgBoxStyle.Exclamation, _
                    Application.ProductName)
                Return
            End If

            ' The user must accept the new paper size before printing goes on, because the presets
            ' and limits were just recomputed for it.
            If paper_changed Then
                Dim res As MsgBoxResult = MsgBox(My.Resources.Message_PaperSizeChanged, _
                    MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, _
                    My.Resources.Message_Title_PaperSizeChanged)
                If res <> MsgBoxResult.Yes Then
                    Return
                End If
            End If

            ' The collate question is asked only when CanCollate holds for the dialog's settings.
            ' The Auto setting asks on every platform except Win32NT with version 5.1. Cancelling
            ' the question stops the print.
            If CanCollate(Me.PrintDoc.PrinterSettings) Then
                Dim checks_confirm As Boolean
                Select Case My.Settings.ConfirmCollate
                    Case ConfirmCollateEnum.ConfirmCollate.Auto
                        Dim env As OperatingSystem = System.Environment.OSVersion
                        checks_confirm = Not (env.Platform = PlatformID.Win32NT AndAlso _
                        env.Version.Major = 5 AndAlso env.Version.Minor = 1)
                    Case ConfirmCollateEnum.ConfirmCollate.Yes
                        checks_confirm = True
                    Case ConfirmCollateEnum.ConfirmCollate.No
                        checks_confirm = False
                End Select

                If checks_confirm Then
                    Dim confirm As MsgBoxResult = MsgBox(My.Resources.Message_ConfirmCollate, _
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, _
                        My.Resources.Message_Title_ConfirmCollate)

                    Select Case confirm
                        Case MsgBoxResult.Yes
                            Me.PrintDoc.PrinterSettings.Collate = True
                        Case MsgBoxResult.No
                            Me.PrintDoc.PrinterSettings.Collate = False
                        Case Else
                            Return
                    End Select
                End If
            End If

            Me.WrapPrinter.Print()
        End If
    End Sub

    ''' <summary>
    ''' True only when more than one copy of more than one page is printed. Example: MaximumPage 3,
    ''' Copies 2 and SomePages from 2 to 2 gives 0 and returns False, while from 1 to 2 gives 1 and
    ''' returns True. Any other range kind returns False.
    ''' </summary>
    Private Shared Function CanCollate(ByVal settings As PrinterSettings) As Boolean
        If settings.MaximumPage <= 1 Then Return False
        If settings.Copies <= 1 Then Return False

        Select Case settings.PrintRange
            Case PrintRange.AllPages
                Return True
            Case PrintRange.SomePages
                Return 1 <= settings.ToPage - settings.FromPage
            Case Else
                Return False
        End Select

    End Function

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PrintButton.Click
        Print()
    End Sub

    ''' <summary>
    ''' The first manual edit to a count or overlap switches from a preset to Free. Callers hold
    ''' insideDealing, so the combo change doesn't fire the Free item's handler, and the mode is set
    ''' here directly instead.
    ''' </summary>
    Private Sub ModeChangeIfOptionSelected()
        If mode = SettingMode.OptionSelect Then
            mode = SettingMode.Free
            PrintOptionCombo.SelectedItem = item_mode_free
        End If
    End Sub

    ''' <summary>
    ''' Loads an image from a file chosen by the user and hands it to WrapPrinter. It then enables
    ''' the controls, sets new page and frame count limits, and rebuilds the presets. A cancelled
    ''' dialog or a failed load leaves everything unchanged.
    ''' </summary>
    Private Sub SetImage()
        Dim selector As New OpenFileDialog
        selector.Filter = My.Resources.Image_Select_Filter
        selector.FilterIndex = 0
        selector.Title = My.Resources.Image_Select_Title
        If selector.ShowDialog() <> Windows.Forms.DialogResult.OK _
        Then Return

        Dim img As Image = Nothing
        Try
            img = Image.FromFile(selector.FileName)
            Me.WrapPrinter.SetImage(img)
        Catch ex As Exception
            MsgBox(My.Resources.Message_ImageCantOpen, _
                MsgBoxStyle.Exclamation, _
                Application.ProductName)
            Return
        Finally
            ' The image is disposed on success as well as on failure, so anything WrapPrinter
            ' needs from it has to be taken during SetImage.
            If img IsNot Nothing Then
                img.Dispose()
            End If
        End Try

        ' The file name without its extension becomes both the window title and the printer's
        ' PrintFileName.
        Me.Text = System.IO.Path.GetFileNameWithoutExtension(selector.FileName)

        Me.PrintDoc.PrinterSettings.PrintFileName = Me.Text

        EnableControls()

        insideDealing = True
        Try
            Dim maxSizes As WrapPrintMaxSizes = Me.WrapPrinter.GetMaxSizes()
            Me.PageCountInput.UpperLimit = maxSizes.PageCount
            Me.FrameCountInput.UpperLimit = maxSizes.FrameCount
        Finally
            insideDealing = False
        End Try

        ReconstructPrintOption()
    End Sub

    ''' <summary>
    ''' After a rebuild it picks the first preset if none was chosen before, and otherwise the
    ''' preset closest to lastSelectedPrintOption. When no preset exists at all, it selects Free and
    ''' resets WrapPrinter and the inputs to a starting state.
    ''' </summary>
    Private Sub AutoSelectPrintOption()
        If lastSelectedPrintOption Is Nothing Then
            For Each obj In PrintOptionCombo.Items
                If TypeOf (obj) Is ItemSelectedCallback(Of WrapPrintContext) Then
                    PrintOptionCombo.SelectedItem = obj
                    Return
                End If
            Next
        Else
            Dim nearOption As WrapPrintContext = Nothing
            Dim nearCallback As ItemSelectedCallback(Of WrapPrintContext) = Nothing
            For Each obj In PrintOptionCombo.Items
                If Not (TypeOf (obj) Is ItemSelectedCallback(Of WrapPrintContext)) Then
                    Continue For
                End If
                Dim callback As ItemSelectedCallback(Of WrapPrintContext) = _
                    CType(obj, ItemSelectedCallback(Of WrapPrintContext))
                ' Folds NearContext pairwise over the presets. The callback changes only when the
                ' current option wins by reference, so when NearContext returns the earlier
                ' candidate, the earlier entry stays chosen.
                Dim currentOption As WrapPrintContext = callback.GetParam()
                If nearOption Is Nothing Then
                    nearOption = currentOption
                    nearCallback = callback
                Else
                    nearOption = Me.lastSelectedPrintOption.NearContext _
                    (nearOption, currentOption)
                    If nearOption Is currentOption Then
                        nearCallback = callback
                    End If
                End If
            Next
            If nearCallback IsNot Nothing Then
                PrintOptionCombo.SelectedItem = nearCallback
            End If
        End If

        ' The starting state is one page, one split, the largest frame count WrapPrinter allows,
        ' no overlap and go-round off. The values are written only after SetContext and
        ' GetMaxSizes, so the limits are already in place.
        If PrintOptionCombo.SelectedItem Is Nothing Then
            PrintOptionCombo.SelectedItem = item_mode_free
            ' 初期状態
            Dim firstMode As New WrapPrintContext
            firstMode.PageCount = 1
            firstMode.SplitCount = 1
            WrapPrinter.SetContext(firstMode)
            Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
            Me.WrapPrinter.SetFrameCount(maxSizes.FrameCount, False, 0.0)
            insideDealing = True
            Try
                PageCountInput.UpperLimit = maxSizes.PageCount
                SplitCountInput.UpperLimit = maxSizes.SplitCount
                FrameCountInput.UpperLimit = maxSizes.FrameCount
                SetMaxOverlapWidth(maxSizes.OverlapWidth)
                PageCountInput.SetValueWithoutTrigger(1)
                SplitCountInput.SetValueWithoutTrigger(1)
                FrameCountInput.SetValueWithoutTrigger(maxSizes.FrameCount)
                OverlapWidthInput.SetValueWithoutTrigger(0)
                GoRoundCheck.Checked = False
            Finally
                insideDealing = False
            End Try
        End If
        ' そのまま。手続きはコンボボックスのSelectedIndexChanged
        ' に任せる
    End Sub
    Private Sub ImageSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ImageSetupButton.Click
        SetImage()
    End Sub

    ''' <summary>
    ''' The margin warning comes after the settings are applied, so it only informs the user and
    ''' never blocks the change.
    ''' </summary>
    Private Sub SetPage()
        If PageSetupDlg.ShowDialog() <> Windows.Forms.DialogResult.OK _
        Then Return

        SetPageSettings(PageSetupDlg.PageSettings)
        WarnIfMarginIsShort(PageSetupDlg.PageSettings)
    End Sub

    ''' <summary>
    ''' Shared path for page setup, print-dialog paper changes and margin minimizing. It passes the
    ''' settings to WrapPrinter, logs the page geometry, refreshes the limits under insideDealing,
    ''' and then rebuilds the presets, because the available options depend on the new print bounds.
    ''' </summary>
    Private Sub SetPageSettings(ByVal settings As PageSettings)
        WrapPrinter.SetPageSettings(settings)
        Logger.VerboseLog( _
            "PageSettings=" & settings.ToString _
            & ", Bounds=" & settings.Bounds.ToString _
            & ", PrintableArea=" & settings.PrintableArea.ToString _
            & ", HardMarginX=" & settings.HardMarginX.ToString _
            & ", HardMarginY=" & settings.HardMarginY.ToString)

        insideDealing = True
        Try
            Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
            PageCountInput.UpperLimit = maxSizes.PageCount
            FrameCountInput.UpperLimit = maxSizes.FrameCount
            ' The new width can move the frame count to its smallest fraction. Before an image there
            ' is no count, and the box stays empty.
            If FrameCountInput.HoldValue <> WrapPrinter.GetFrameCount() Then
                FrameCountInput.SetValueWithoutTrigger(WrapPrinter.GetFrameCount())
            End If
            SetMaxOverlapWidth(maxSizes.OverlapWidth)
        Finally
            insideDealing = False
        End Try

        ' 再度自動(初回では問題なし)
        ReconstructPrintOption()
    End Sub

    ''' <summary>
    ''' Rounds a margin up to a whole number, but treats any gap under 1 as zero. Example: 0.6 gives
    ''' 0, 1.0 gives 1 and 3.2 gives 4.
    ''' </summary>
    Private Shared Function CeilIfge1(ByVal value As Single) As Integer
        If value < 1.0F Then
            Return 0
        Else
            Return CInt(Math.Ceiling(value))
        End If
    End Function

    ''' <summary>
    ''' Finds the smallest margin on each side as the distance between the paper Bounds and the
    ''' printable area, both in the hundredths of an inch that System.Drawing.Printing uses.
    ''' </summary>
    Private Shared Function CalcMinMargins(ByVal settings As PageSettings) As Margins
        Dim result As New Margins

        'RectangleFの切り捨て(誤差0.00**などによる損失)があるが
        '硬月間隔的にぎりぎりの状態のため無視
        Dim print_area As RectangleF
        ' In landscape the printable area's X and Y, and its width and height, are swapped to
        ' match the landscape Bounds. Example: a printable area of 16, 25, 818, 1050 on landscape
        ' bounds of 1100 by 850 becomes 25, 16, 1050, 818, which gives left 25, right 25, top 16
        ' and bottom 16.
        If settings.Landscape Then
            print_area = New RectangleF(settings.PrintableArea.Y, settings.PrintableArea.X, _
            settings.PrintableArea.Height, settings.PrintableArea.Width)
        Else
            print_area = settings.PrintableArea
        End If

        result.Left = CeilIfge1(print_area.Left - settings.Bounds.Left)
        result.Right = CeilIfge1(settings.Bounds.Right - print_area.Right)
        result.Top = CeilIfge1(print_area.Top - settings.Bounds.Top)
        result.Bottom = CeilIfge1(settings.Bounds.Bottom - print_area.Bottom)

        Return result
    End Function

    ''' <summary>
    ''' Fills msg_base by position: {0} is the unit name, and {1} to {4} are the left, right, top
    ''' and bottom margins converted to the startup unit.
    ''' </summary>
    Private Shared Function FormatMarginStrings(ByVal min_margins As Margins, ByVal msg_base As String) As String
        Dim unit_str As String
        Dim left As String
        Dim right As String
        Dim top As String
        Dim bottom As String
        If ScaleUtils.IsMetricAtStartup Then
            unit_str = My.Resources.Unit_MM
            left = FormatMMInMarginTooShortMessage(min_margins.Left)
            right = FormatMMInMarginTooShortMessage(min_margins.Right)
            top = FormatMMInMarginTooShortMessage(min_margins.Top)
            bottom = FormatMMInMarginTooShortMessage(min_margins.Bottom)
        Else
            unit_str = My.Resources.Unit_INCH
            left = FormatInchInMarginTooShortMessage(min_margins.Left)
            right = FormatInchInMarginTooShortMessage(min_margins.Right)
            top = FormatInchInMarginTooShortMessage(min_margins.Top)
            bottom = FormatInchInMarginTooShortMessage(min_margins.Bottom)
        End If
        Return String.Format(msg_base, unit_str, left, right, top, bottom)
    End Function
    ''' <summary>
    ''' Warns only when at least one margin in settings is smaller than the minimum from
    ''' CalcMinMargins. The message names each short side, joined with the Label_Join resource, and
    ''' lists all four minimums.
    ''' </summary>
    Private Shared Sub WarnIfMarginIsShort(ByVal settings As PageSettings)
        Dim min_margins As Margins = CalcMinMargins(settings)
        Dim short_left As Boolean = settings.Margins.Left < min_margins.Left
        Dim short_right As Boolean = settings.Margins.Right < min_margins.Right
        Dim short_top As Boolean = settings.Margins.Top < min_margins.Top
        Dim short_bottom As Boolean = settings.Margins.Bottom < min_margins.Bottom

        If (Not short_left) AndAlso (Not short_right) _
        AndAlso (Not short_top) AndAlso (Not short_bottom) Then
            Return
        End If

        Dim short_margins As New List(Of String)

        If short_left Then
            short_margins.Add(My.Resources.Label_Left)
        End If
        If short_right Then
            short_margins.Add(My.Resources.Label_Right)
        End If
        If short_top Then
            short_margins.Add(My.Resources.Label_Top)
        End If
        If short_bottom Then
            short_margins.Add(My.Resources.Label_Bottom)
        End If

        Dim joined As String = String.Join(My.Resources.Label_Join, short_margins.ToArray())

        Dim margin_strings As String = FormatMarginStrings(min_margins, My.Resources.Message_TooShortMargin_Min_Format)
        Dim message As String = String.Format( _
            My.Resources.Message_TooShortMargin_Format, _
            joined, _
            margin_strings)
        MsgBox(message, MsgBoxStyle.Exclamation, Application.ProductName)
    End Sub

    ''' <summary>
    ''' The margin values are in hundredths of an inch and are converted to millimeters before they
    ''' are formatted with MARGIN_FORMAT_IN_MESSAGE.
    ''' </summary>
    Private Shared Function FormatMMInMarginTooShortMessage(ByVal mi As Integer) As String
        Return Format(ScaleUtils.MItoMM(mi), MARGIN_FORMAT_IN_MESSAGE)
    End Function
    Private Shared Function FormatInchInMarginTooShortMessage(ByVal mi As Integer) As String
        Return Format(ScaleUtils.MItoI(mi), MARGIN_FORMAT_IN_MESSAGE)
    End Function

    Private Sub PageSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PageSetupButton.Click
        SetPage()
    End Sub

    ''' <summary>
    ''' In Free mode the new page count goes to WrapPrinter, and the frame count limit, which
    ''' depends on it, is refreshed. In Interlocking mode nothing is applied, though the Finally
    ''' block still clears insideDealing.
    ''' </summary>
    Private Sub PageCountInput_ValueChanged(ByVal value As Double) Handles PageCountInput.ValueChanged
        If insideDealing Then Return
        insideDealing = True
        Try
            ModeChangeIfOptionSelected()
            Select Case mode
                Case SettingMode.Free
                    WrapPrinter.SetPageCount(CInt(value))
                    Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
                    FrameCountInput.UpperLimit = maxSizes.FrameCount
                Case SettingMode.Interlocking
                    Return
            End Select
        Finally
            insideDealing = False
        End Try
    End Sub

    Private Sub SplitCountInput_ValueChanged(ByVal value As Double) Handles SplitCountInput.ValueChanged
        If insideDealing Then Return
        insideDealing = True
        Try
            ModeChangeIfOptionSelected()
            Select Case mode
                Case SettingMode.Free
                    WrapPrinter.SetSplitCount(CInt(value))
                    Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
                    FrameCountInput.UpperLimit = maxSizes.FrameCount
                Case SettingMode.Interlocking
                    Return
            End Select
        Finally
            insideDealing = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter while a frame count is flagged as invalid restores the fallback value and the normal
    ''' color, selects the text for retyping, and marks the key handled so the form does no further
    ''' Enter processing.
    ''' </summary>
    Private Sub FrameCountInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles FrameCountInput.KeyDown
        If e.KeyCode <> Keys.Enter Then Return
        If Not Me.needToFallbackFrameCount Then Return

        Me.needToFallbackFrameCount = False
        Me.FrameCountInput.SetValueWithoutTrigger _
            (Me.frameCountFallbackValue)
        Me.FrameCountInput.BackColor = Me.FrameCountInput.NormalColor
        Me.FrameCountInput.SelectAll()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Leaving the box while the value is still flagged also puts the fallback value back, so an
    ''' invalid count is not left showing.
    ''' </summary>
    Private Sub FrameCountInput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles FrameCountInput.LostFocus
        If Not Me.needToFallbackFrameCount Then Return

        '入力変更中に不正と判断されたままフォーカスを失った場合
        Me.needToFallbackFrameCount = False
        Me.FrameCountInput.SetValueWithoutTrigger _
            (Me.frameCountFallbackValue)
    End Sub
    ''' <summary>
    ''' The typed count is passed on together with the fallback fields. When the flag is set
    ''' afterwards, the box turns yellow until Enter or a focus loss restores the fallback.
    ''' </summary>
    Private Sub FrameCountInput_ValueChanged(ByVal value As Double) Handles FrameCountInput.ValueChanged
        If insideDealing Then Return
        insideDealing = True
        Try
            ModeChangeIfOptionSelected()

            WrapPrinter.SetFrameCount _
                (value, Me.needToFallbackFrameCount, Me.frameCountFallbackValue)

            If Me.needToFallbackFrameCount Then
                Me.FrameCountInput.BackColor = Color.Yellow
            End If
        Finally
            insideDealing = False
        End Try
    End Sub

    ''' <summary>
    ''' Converts the typed overlap from the startup unit to integer units before passing it on. When
    ''' WrapPrinter reports through auto_fixed that it adjusted the frame count, the frame count box
    ''' is updated to match. The limits and the go-round check follow the new overlap.
    ''' </summary>
    Private Sub OverlapWidthInput_ValueChanged(ByVal value As Double) Handles OverlapWidthInput.ValueChanged
        If insideDealing Then Return
        insideDealing = True
        Try
            ModeChangeIfOptionSelected()
            Dim auto_fixed As Boolean
            Dim overlap As Integer
            If ScaleUtils.IsMetricAtStartup Then
                overlap = ScaleUtils.MMtoMI(value)
            Else
                overlap = ScaleUtils.ItoMI(value)
            End If

            WrapPrinter.SetOverlapWidth(overlap, auto_fixed)
            If auto_fixed Then
                FrameCountInput.SetValueWithoutTrigger(WrapPrinter.GetFrameCount())
            End If
            Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
            PageCountInput.UpperLimit = maxSizes.PageCount
            FrameCountInput.UpperLimit = maxSizes.FrameCount

            EnableGoRoundCheck()
        Finally
            insideDealing = False
        End Try
    End Sub

    ''' <summary>
    ''' Changing go-round changes the frame count WrapPrinter computes, so the frame count box and
    ''' both limits are refreshed right after.
    ''' </summary>
    Private Sub GoRoundCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles GoRoundCheck.CheckedChanged
        If insideDealing Then Return
        insideDealing = True
        Try
            ModeChangeIfOptionSelected()

            WrapPrinter.SetOverlapGoRound(GoRoundCheck.Checked)
            FrameCountInput.SetValueWithoutTrigger(WrapPrinter.GetFrameCount())
            Dim maxSizes As WrapPrintMaxSizes = WrapPrinter.GetMaxSizes()
            PageCountInput.UpperLimit = maxSizes.PageCount
            FrameCountInput.UpperLimit = maxSizes.FrameCount
        Finally
            insideDealing = False
        End Try
    End Sub

    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ImageToolStripMenuItem.Click
        SetImage()
    End Sub

    Private Sub PageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PageToolStripMenuItem.Click
        SetPage()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PrintToolStripMenuItem.Click
        Print()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles AboutToolStripMenuItem.Click
        My.Forms.AboutDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a separate window by starting another process from the same executable, subject to the
    ''' same registration check as printing.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles NewToolStripMenuItem.Click
        If RegistrationChecker.DoesBlock() Then Return

        Dim wrapPrinterProcess As New System.Diagnostics.Process
        wrapPrinterProcess.StartInfo.FileName = Application.ExecutablePath
        wrapPrinterProcess.Start()
    End Sub

    ''' <summary>
    ''' The chosen collate behavior is saved at once, and Print reads it on each later print.
    ''' </summary>
    Private Sub ConfirmCollateOptionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ConfirmCollateOptionToolStripMenuItem.Click
        Dim dlg As New ConfirmCollateConfigDialog()
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            My.Settings.ConfirmCollate = dlg.ConfirmCollate
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Shows the minimum margins in the startup unit. On OK they become the document's margins and
    ''' go through SetPageSettings, which also rebuilds the presets.
    ''' </summary>
    Private Sub MinimizeMarginToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MinimizeMarginToolStripMenuItem.Click
        Dim margins As Margins = CalcMinMargins(PrintDoc.DefaultPageSettings)

        Dim margin_message As String = FormatMarginStrings(margins, My.Resources.Message_Confirm_Minimize_Margin)
        Dim msg_result As MsgBoxResult = MsgBox(margin_message, MsgBoxStyle.OkCancel, _
                                                My.Resources.Message_Title_Confirm_Minimize_Margin)

        If msg_result = MsgBoxResult.Ok Then
            Me.PrintDoc.DefaultPageSettings.Margins.Left = margins.Left
            Me.PrintDoc.DefaultPageSettings.Margins.Right = margins.Right
            Me.PrintDoc.DefaultPageSettings.Margins.Top = margins.Top
            Me.PrintDoc.DefaultPageSettings.Margins.Bottom = margins.Bottom
            Me.SetPageSettings(Me.PrintDoc.DefaultPageSettings)
        End If

    End Sub

    Private Sub RegistrationToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles RegistrationToolStripMenuItem.Click
        RegistrationChecker.RequestRegistration()
    End Sub
End Class
