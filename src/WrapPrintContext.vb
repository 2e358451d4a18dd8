' Builds and ranks layouts for printing a long image as strips across printed pages, then turns
' each layout into a short label. Each instance records a page count, strips per page, a frame
' count that may be fractional, and an optional overlap between neighbouring frames.
' LineUpInitialOptions is the entry point. It gathers candidates from the split-based, page-based,
' overlap-reducing and short-side builders, then sorts them with CompareTo. NearContext picks
' whichever of two candidates is closest to the current instance.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class WrapPrintContext
    Implements System.IComparable

    Private Const WIDTH_FRAME_COUNT As Integer = 5

    Private Const WIDTH_OVERLAP_MM As Integer = 5
    Private Const WIDTH_OVERLAP_I As Integer = 5

    ''' <summary>
    ''' LineUpInitialOptions tries each page count in this inclusive range, here 1 through 5, unless
    ''' a split-based candidate already produced that page count.
    ''' </summary>
    Private Const INITIAL_AT_LEAST_OPTION_PAGE_FROM As Integer = 1
    Private Const INITIAL_AT_LEAST_OPTION_PAGE_TO As Integer = 5

    ' 横(または、縦)に並べる分割数を表す
    Public SplitCount As Integer

    ' ページ数を表す
    Public PageCount As Integer

    ' いくつの枠にわけるのかを表す
    ' 通常は SplitCount * PageCount だが、
    ' SplitCount or PageCount で割り切れない場合は小さい数になる
    Public FrameCount As Double

    ' 隣接するフレームのオーバーラップ幅を表す (単位はデバイスピクセル)
    Public OverlapWidth As Single

    ' 隣接するフレームにオーバーラップがある場合、
    ' それは表面の幅を示すか、裏面の幅を示すか
    Public OverlapGoRound As Boolean

    ''' <summary>
    ''' Builds the page count, or "pages x split" when SplitCount is not 1, and then any notes in
    ''' brackets. The no-split note, a frame count smaller than the page capacity, and the overlap
    ''' width each become a note.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str_count As String
        Dim list As New List(Of String)

        If (SplitCount = 1) Then
            list.Add(My.Resources.WrapPrintContext_NoSplit)
            str_count = String.Format(My.Resources.WrapPrintContext_PageCount_Format, PageCount)
        Else
            str_count = String.Format(My.Resources.WrapPrintContext_PageCountXSplitCount_Format, PageCount, SplitCount)
        End If

        ' A shortfall happens when the frames do not fill every strip on every page, as from the
        ' page-based or short-side builders.
        If (FrameCount < PageCount * SplitCount) Then
            list.Add(
                String.Format(My.Resources.WrapPrintContext_FrameCount_Format, _
                              NumberFormatUtils.FormatDouble(FrameCount, WIDTH_FRAME_COUNT)))
        End If

        If (OverlapWidth > 0) Then
            Dim format As String
            ' Converts the stored width to millimetres or inches depending on the startup unit
            ' setting. CInt rounds the Single first.
            If (ScaleUtils.IsMetricAtStartup) Then
                format = String.Format(My.Resources.WrapPrintContext_Overlap_mm_Format, _
                                       NumberFormatUtils.FormatDouble(ScaleUtils.MItoMM(CInt(OverlapWidth)), WIDTH_OVERLAP_MM))
            Else
                format = String.Format(My.Resources.WrapPrintContext_Overlap_i_Format, _
                                       NumberFormatUtils.FormatDouble(ScaleUtils.MItoI(CInt(OverlapWidth)), WIDTH_OVERLAP_I))
            End If
            If OverlapGoRound Then
                format = format & My.Resources.WrapPrintContext_OverlapGoRound
            End If
            list.Add(format)
        End If

        Dim str_option As String
        str_option = ""
        ' Joins the notes with commas inside one pair of brackets, giving "(a,b,c)". With no notes
        ' the suffix is empty.
        If (list.Count > 0) Then
            str_option = list(0)
            For i As Integer = 1 To list.Count - 1
                str_option = str_option & "," & list(i)
            Next
            str_option = "(" & str_option & ")"
        End If

        Return str_count & str_option
    End Function

    ''' <summary>
    ''' Scales the image so its height fills one strip, height / splitCount, and counts how many
    ''' whole print widths it spans. Example: height 700, width 1000, imageRatio 10, split 2 gives
    ''' strip 350, image length 3500, 3 frames. That rounds down to 2, a multiple of 2, so the
    ''' result is 1 page of 2 frames. FrameCount always equals PageCount * SplitCount here.
    ''' </summary>
    Private Shared Function CreateApproximateContextBySplit(ByVal imageRatio As Double, _
                                                     ByVal printBounds As Rectangle, _
                                                     ByVal splitCount As Double) As WrapPrintContext

        Try
            ' 分割数指定によるあたりを付けるロジック
            Dim frameWidth As Single = CSng(printBounds.Height / splitCount)
            Dim rotatedWidth As Single = CSng(frameWidth * imageRatio)

            Dim pagesPerStrip As Integer = CType(Int(rotatedWidth / printBounds.Width), Integer)

            ' Fractional degrees such as 4/3 keep their thinner strip height for the frame count
            ' but are stored as SplitCount 1.
            Dim realSplit As Integer = CType(Math.Floor(splitCount), Integer)

            ' Too few frames to fill even one page of strips gives no candidate.
            If pagesPerStrip < realSplit Then
                Return Nothing
            End If

            ' 列数を並べた時のページ数を求める。
            Dim realFrame As Integer = (pagesPerStrip \ realSplit) * realSplit

            ' realFrame is a multiple of realSplit, so this division is exact.
            Dim realPageCount As Integer = realFrame \ realSplit

            Dim value As New WrapPrintContext
            value.PageCount = realPageCount
            value.SplitCount = realSplit
            value.FrameCount = realFrame
            Return value

        Catch ex As ArithmeticException
            ' An out-of-range Double-to-Integer conversion raises OverflowException, and integer
            ' division by zero raises DivideByZeroException. Both are ArithmeticException, so the
            ' candidate is dropped after logging.
            Logger.VerboseLog("CreateApproximateContextBySplit: " + ex.ToString())
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Solves for the strip count that fits the image on pageCount pages. With s strips the image
    ''' yields numberOfSheet / s frames, which fill numberOfSheet / s² pages, so s =
    ''' sqrt(numberOfSheet / pageCount). An integral split is then chosen by rounding that s up or
    ''' down.
    ''' </summary>
    Private Shared Function CreateApproximateContextByPage(ByVal imageRatio As Double, _
                                                           ByVal printBounds As Rectangle, _
                                                           ByVal pageCount As Integer) As WrapPrintContext

        Try
            ' ページ数指定によるあたりを付けるロジック

            ' 印刷範囲アスペクト比
            Dim ratio As Double = printBounds.Width / printBounds.Height

            ' 印刷範囲上画像を一列に並べられる数
            Dim numberOfSheet As Double = imageRatio / ratio

            ' pagecount枚に収めるための一辺の分割数
            Dim squareSplit As Double = Math.Sqrt(numberOfSheet / pageCount)

            ' 1辺の分割数の上下の数
            Dim upSplit As Integer = CType(Math.Ceiling(squareSplit), Integer)
            ' Example: numberOfSheet 20, pageCount 3 gives s ≈ 2.58, so upSplit 3 and downSplit 2.
            Dim downSplit As Integer = CType(Math.Floor(squareSplit), Integer)

            Dim turnOrientation_MaxFrame As Double
            Dim turnOrientation_SplitX As Integer

            ' An exact square root needs no choice. When the root is below 1, downSplit 0 would
            ' divide by zero, so one strip (upSplit) is used.
            If upSplit = downSplit OrElse downSplit = 0 Then
                turnOrientation_SplitX = upSplit
                turnOrientation_MaxFrame = Math.Floor(numberOfSheet / upSplit)
            Else
                ' 上下の分割数のい場合
                ' up   : X=10 枚数=20
                ' down : X= 5 枚数=23
                ' という場合なら down (down==pageCount だと * pagecount <= pageCountを満たさない)
                '
                ' up   : X=10 枚数=20
                ' down : X= 5 枚数=18
                ' という場合なら up

                Dim turnOrientation_MaxFrameUp As Integer = CType(Math.Floor(numberOfSheet / upSplit), Integer)
                ' Since downSplit is below the ideal s, its frames can exceed what pageCount pages
                ' hold, so they are capped at downSplit * pageCount. upSplit is at least s, so its
                ' frame count never exceeds the capacity and needs no cap.
                Dim turnOrientation_MaxFrameDown As Integer = CType(Math.Min(
                                Math.Floor(numberOfSheet / downSplit),
                                downSplit * pageCount), Integer)

                ' Ties go to the fewer, taller strips. In the example, up gives floor(20/3) = 6
                ' and down gives min(10, 6) = 6, so split 2 with 6 frames is chosen.
                If turnOrientation_MaxFrameUp <= turnOrientation_MaxFrameDown Then
                    ' Down(downSplit)を採用
                    turnOrientation_SplitX = downSplit
                    turnOrientation_MaxFrame = turnOrientation_MaxFrameDown
                Else
                    ' Up(upSplit)を採用
                    turnOrientation_SplitX = upSplit
                    turnOrientation_MaxFrame = turnOrientation_MaxFrameUp
                End If
            End If

            ' FrameCount may be below PageCount * SplitCount. The caller checks this with
            ' IsWasteful and IsFullFrame.
            Dim value As New WrapPrintContext
            value.PageCount = pageCount
            value.SplitCount = turnOrientation_SplitX
            value.FrameCount = turnOrientation_MaxFrame
            Return value

        Catch ex As ArithmeticException
            Logger.VerboseLog("CreateApproximateContextByPage: " + ex.ToString())
            Return Nothing
        End Try

    End Function

    '
    ' 短辺を満たす、最低限の分割数をもとめます。
    ' 幅が 1 がの分割で、分割数の向きは横です。
    '
    Public Shared Function CreateFillShortSideContext(ByVal imageRatio As Double, _
                                                      ByVal printBounds As Rectangle) As WrapPrintContext
        Try
            ' Image length in device units when its height equals the print height, truncated to
            ' whole units.
            Dim printFrame As Integer = CType(Int(imageRatio * printBounds.Height), Integer)

            ' Example: imageRatio 3.5, height 700, width 1000 gives printFrame 2450, split 2 and
            ' remainder 450. That yields PageCount 3 and FrameCount 2.45.
            Dim split As Integer = printFrame \ printBounds.Width
            Dim remainder As Integer = printFrame Mod printBounds.Width

            Dim value As New WrapPrintContext()
            value.PageCount = split
            If (remainder > 0) Then
                value.PageCount += 1
            End If

            value.SplitCount = 1
            ' "/" on two Integers yields a Double, so FrameCount keeps the fraction of the last,
            ' partly filled page.
            value.FrameCount = split + remainder / printBounds.Width

            Return value

        Catch ex As ArithmeticException
            Logger.VerboseLog("CreateFillShortSideContext: " + ex.ToString())
            Return Nothing
        End Try

    End Function

    ' 16 9(横に16で縦 9のページ)の比を持つページであれば、
    ' A4縦-4x4-pdfをA4横-5x3-pdfに指定できる。(つまり、それぞれのフレームの幅を最大で縮めることで不要なページを減らせるわけ)
    ' フレームの幅を縮める(= オーバーラップさせる)ことで不要なページを減らす。
    Private Shared Function CreateWasteReducedByOverlap(ByVal pageCount As Integer, _
                                                ByVal splitCount As Integer, _
                                                ByVal frame As Integer, _
                                                ByVal use_goround As Boolean, _
                                                ByVal imageRatio As Double, _
                                                ByVal printBounds As Rectangle) As WrapPrintContext
        ' Let L = imageRatio * height / splitCount be the image length at strip height. The
        ' overlap is the extra width spread so that exactly frame frames cover L.
        Try
            Dim width As Integer
            ' In this mode each frame overlaps once, so the overlap is W - L / frame. Example: W
            ' 1000, L 2700, frame 3 gives 100.
            If (use_goround) Then
                ' 隣り合うフレームにオーバーラップ幅を指定する
                ' 1ページ内につき、次のページと一度だけオーバーラップさせます
                '
                ' A3横-2x2パパレート を A3横-3x2両面オーバーラップ印刷するイメージ
                ' +----+----+
                ' | A  | A' |
                ' +----+----+-----+
                ' |    |  B |  B' |
                ' +----+----+-----+
                width = CType(Math.Ceiling((printBounds.Width - (imageRatio * printBounds.Height) / splitCount / frame)), Integer)
            Else
                ' frame - 1 joins share the excess below, so a single frame has no join and no
                ' candidate.
                If (frame = 1) Then
                    Return Nothing
                End If
                '
                ' オーバーラップを挟んで枚数が増えないパターン
                ' 1ページがAパターン
                ' パパレートを 3枚 に収める場合は下図のイメージ
                ' +--------+
                ' |   A    |
                ' +-----+--+--+--+
                ' | C |   B |  C  |
                ' +-----+-----+-----+
                '
                ' 複数ページ式なので、ページより大きいオーバラップ幅は設定できない。
                width = CType(Math.Ceiling((frame * printBounds.Width - (imageRatio * printBounds.Height) / splitCount) / (frame - 1)), Integer)
            End If

            ' Overlaps wider than MAX_OVERLAP_SCALE times the page width are rejected.
            If (width / printBounds.Width > MAX_OVERLAP_SCALE) Then
                ' 一枚の幅の20%以上は捨てるので無駄
                Return Nothing
            End If

            Dim value As New WrapPrintContext
            value.PageCount = pageCount
            value.SplitCount = splitCount
            value.FrameCount = frame
            value.OverlapWidth = width
            value.OverlapGoRound = use_goround
            Return value
        Catch ex As ArithmeticException
            Logger.VerboseLog("CreateWasteReducedByOverlap: " + ex.ToString())
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Tries each frame count above the natural maximum up to full page capacity, in both overlap
    ''' modes. The natural maximum is floor(L / W), so each tried frame count exceeds L / W and the
    ''' computed overlap is positive.
    ''' </summary>
    Private Shared Function CreateWasteReducedList(ByVal context As WrapPrintContext,
                                                   ByVal imageRatio As Double,
                                            ByVal printBounds As Rectangle) As List(Of WrapPrintContext)
        Dim results As New List(Of WrapPrintContext)
        Dim _pageFrame As Integer = context.PageCount * context.SplitCount
        ' Example: 3 pages of 2 strips with FrameCount 4 tries 6 and then 5. Step -1 yields
        ' nothing when FrameCount already fills the pages.
        For i As Integer = _pageFrame To CInt(context.FrameCount + 1) Step -1
            Dim no_goround_value As WrapPrintContext = CreateWasteReducedByOverlap(context.PageCount, context.SplitCount, i, False, imageRatio, printBounds)
            ' Drops variants that leave at least one page's worth of strips empty.
            If (no_goround_value IsNot Nothing AndAlso no_goround_value.IsWasteful = False) Then
                results.Add(no_goround_value)
            End If

            Dim goround_value As WrapPrintContext = CreateWasteReducedByOverlap(context.PageCount, context.SplitCount, i, True, imageRatio, printBounds)
            If (goround_value IsNot Nothing AndAlso goround_value.IsWasteful = False) Then
                results.Add(goround_value)
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Returns an empty list for any zero dimension. Otherwise it collects, in order, the
    ''' split-based, page-based, overlap and short-side candidates, sorted by CompareTo.
    ''' </summary>
    Public Shared Function LineUpInitialOptions(ByVal imageWidth As Integer,
                                                ByVal imageHeight As Integer,
                                                ByVal printBounds As Rectangle) As List(Of WrapPrintContext)
        Dim result As New List(Of WrapPrintContext)

        If (imageWidth = 0) OrElse (imageHeight = 0) OrElse (printBounds.Width = 0) OrElse (printBounds.Height = 0) Then
            Return result
        End If

        ' 画像サイズxy
        ' 印刷範囲Xpaper x Ypaper 横x縦
        '
        ' Case 1 A = 1, 2, 3, ... (整数)
        '   x に y を掛けて A で割ると縦に y, 横に x/A の大きさの複数枚に分けられる
        ' Case 2 A = 1.5, 2.5, ... (^ n + 0.5)
        '   x に y を掛けて Aで割ると縦に y, 横に x/(A+0.5) の大きさの複数枚に分けられる
        '   x に 2y を掛けて Aで割ると縦に 2y, 横に x/A の大きさの複数枚に分けられる
        ' Case 3 A = 1.3333 (2 から 1.5 にするのは考えた)
        '   x に y を掛けて Aで割ると縦に Y, 横に x/A の大きさの複数枚に分けられる。
        '   x に 2y を掛けて Aで割ると縦に 2Y, 横に x/(3A/4) の大きさの複数枚に分けられる
        '   x に 4y/3 を掛けて Aで割ると縦に 4Y/3, 横に x/A の大きさの複数枚に分けられる。
        '
        ' 積みの方向 A (1, 0.5, 1.3333) について見る(一応 1以外)
        '   面積として分割されたもの
        '     1.3333の場合
        '       x/A
        '     0.5 の場合
        '       x/A
        '       x/(A+0.5)
        '
        ' 一枚を切ったものをどこまで採用するか、 A(1).1
        '   ある程度の積みが完成しているので残っている部分だけなら採用できる というケース(ページ数指定で1枚を切る)
        '
        '   b
        '   b
        '   b
        ' +----+--+
        ' | .  .  |
        ' +  .  . +
        ' |  .  .  |
        ' |   .    |
        ' +--------+
        '
        ' x と y から A(1) と A(1.5) で分割する方法を求める パ パレート a0, a1
        ' 3 * 1 = a1 * (2 * 2)
        ' 2x * 2y = a0 * x * y
        '
        ' A3  x = 1023, y = 724 (A4 x = y = 362)

        Dim imageRatio As Double = imageWidth / imageHeight

        '
        ' ** 分割数指定による、あたりを付けるロジック **
        ' 指定の分割数に対して、修正を加えた結果を返す
        Dim degrees() As Double = {1, 4 / 3, 2, 3, 4, 5}

        ' Keyed by page count. Only the first candidate seen for each page count is kept here, and
        ' it is used to skip page-based work below.
        Dim options As Dictionary(Of Integer, WrapPrintContext) = New Dictionary(Of Integer, WrapPrintContext)
        For i As Integer = 0 To degrees.Length - 1
            Dim value As WrapPrintContext = CreateApproximateContextBySplit(imageRatio, printBounds, degrees(i))
            If Not (value Is Nothing) Then
                If Not options.ContainsKey(value.PageCount) Then
                    options.Add(value.PageCount, value)
                End If

                ' Every non-Nothing split-based candidate is added, even when its page count is
                ' already in options.
                result.Add(value)
            End If
        Next

        '
        ' ** ページ数指定による、あたりを付けるロジック **
        ' ページ数指定による最大枚数を求め、「ページ数 , 最大枚数」  =>  「ページ数, 分割数, 最大枚数」を求める
        For i As Integer = INITIAL_AT_LEAST_OPTION_PAGE_FROM To INITIAL_AT_LEAST_OPTION_PAGE_TO
            ' A page count already covered by a split candidate is not recomputed.
            If options.ContainsKey(i) Then
                Continue For
            End If
            Dim pageContext As WrapPrintContext = CreateApproximateContextByPage(imageRatio, printBounds, i)
            If (pageContext Is Nothing) Then
                Continue For
            End If

            ' Only a non-wasteful candidate is registered. The dictionary key is i, already
            ' checked absent above, so Add cannot hit a duplicate.
            If Not pageContext.IsWasteful Then
                ' ページ数より枚数が少なくは最悪なので
                result.Add(pageContext)
                options.Add(pageContext.PageCount, pageContext)
            End If

            ' Overlap variants are tried even when the plain candidate was wasteful, because each
            ' variant is filtered for waste separately.
            If Not pageContext.IsFullFrame Then
                ' ページ数 x 分割数 - 最大枚数 != 0 なら修正が可能。
                Dim waste_reduced As List(Of WrapPrintContext) = CreateWasteReducedList(pageContext, imageRatio, printBounds)
                result.AddRange(waste_reduced)
            End If
        Next

        Dim shortSide As WrapPrintContext = CreateFillShortSideContext(imageRatio, printBounds)
        ' An integral FrameCount would describe essentially the same single-strip layout as the
        ' degree 1 split candidate, so only a partly filled last page is added.
        If (shortSide IsNot Nothing AndAlso _
            shortSide.FrameCount <> Int(shortSide.FrameCount)) Then
            result.Add(shortSide)
        End If

        result.Sort()
        Return result
    End Function

    ''' <summary>
    ''' True when every strip on every page holds a frame. Exact Double equality works because
    ''' full-frame counts are built from integers.
    ''' </summary>
    Private Function IsFullFrame() As Boolean
        Return FrameCount = SplitCount * PageCount
    End Function

    ''' <summary>
    ''' Wasteful means at least one whole page of strips is empty. Example: split 2, 3 pages,
    ''' FrameCount 4 gives 4 &lt;= 4.
    ''' </summary>
    Private Function IsWasteful() As Boolean
        Return FrameCount <= (SplitCount * PageCount - SplitCount)
    End Function

    ' このオブジェクトが小さいほど - 負を求めます。
    ' つまり、この関数がマイナスを返せばこの値が小さいという事です。
    Public Function CompareTo(ByVal obj As Object) As Integer _
                Implements System.IComparable.CompareTo
        ' Ordering rules: fewer pages, then more strips, then fewer frames, then no overlap first,
        ' then single-side overlap first, then smaller overlap width.
        Dim value As WrapPrintContext = CType(obj, WrapPrintContext)
        '
        ' ページ数を比較
        '
        If PageCount < value.PageCount Then
            Return -1
        ElseIf PageCount > value.PageCount Then
            Return 1
        End If
        '
        ' 分割数を比較。大きいほうを優先
        '
        If SplitCount > value.SplitCount Then
            Return -1
        ElseIf SplitCount < value.SplitCount Then
            Return 1
        End If
        '
        ' 枚数を比較
        '
        If FrameCount < value.FrameCount Then
            Return -1
        ElseIf FrameCount > value.FrameCount Then
            Return 1
        End If
        '
        ' 表面にのるか否か(オーバラップしないことを優先)
        '
        If OverlapWidth = 0 AndAlso value.OverlapWidth > 0 Then
            Return -1
        ElseIf OverlapWidth > 0 AndAlso value.OverlapWidth = 0 Then
            Return 1
        End If

        ' Reached only when both have overlap or neither does, so this separates the two overlap
        ' modes.
        If Not OverlapGoRound AndAlso value.OverlapGoRound Then
            ' オーバーラップの両面比較
            Return -1
        End If

        If OverlapGoRound AndAlso Not value.OverlapGoRound Then
            Return 1
        End If

        '
        ' オーバーラップ幅の小さいいほうを優先(無駄な空き地を減らす)
        '
        If OverlapWidth < value.OverlapWidth Then
            Return -1
        ElseIf OverlapWidth > value.OverlapWidth Then
            Return 1
        End If

        If Not OverlapGoRound AndAlso value.OverlapGoRound Then
            ' オーバーラップの両面比較
            Return -1
        End If

        If OverlapGoRound AndAlso Not value.OverlapGoRound Then
            Return 1
        End If

        ' Equal on every key, so the sort may place the two in either order.
        Return 0
    End Function

    '
    ' コンテキストとマージンを両方見て近いものを採用する
    '
    Public Function NearContext(ByVal a As WrapPrintContext, ByVal b As WrapPrintContext) As WrapPrintContext
        ' Chooses a or b by closeness to this instance's values. The order is page count, strip
        ' count, frame count, then overlap, with a winning full ties. Either argument being
        ' Nothing raises ArgumentException.
        If (a Is Nothing) Then
            Throw New ArgumentException("a Is Nothing")
        End If
        If (b Is Nothing) Then
            Throw New ArgumentException("b Is Nothing")
        End If

        ' comp returns a negative value when a is nearer, a positive value when b is nearer, and 0
        ' on an equal distance.
        Dim cp_page As Integer = comp(PageCount, a.PageCount, b.PageCount)
        If (cp_page < 0) Then
            Return a
        ElseIf (cp_page > 0) Then
            Return b
        End If

        Dim cp_split As Integer = comp(SplitCount, a.SplitCount, b.SplitCount)
        If (cp_split < 0) Then
            Return a
        ElseIf (cp_split > 0) Then
            Return b
        End If

        ' The Double overload is used because FrameCount can be fractional.
        Dim cp_frame As Integer = comp(FrameCount, a.FrameCount, b.FrameCount)
        If (cp_frame < 0) Then
            Return a
        ElseIf (cp_frame > 0) Then
            Return b
        End If

        ' If this instance overlaps, a candidate that also overlaps wins. If neither or both
        ' overlap, the checks fall through. Without overlap here, the Else branch always returns,
        ' so the later checks run only when this instance overlaps.
        If OverlapWidth > 0 Then
            '
            ' 重複するのがよい
            '
            If (a.OverlapWidth > 0 AndAlso b.OverlapWidth = 0) Then
                Return a
            ElseIf (b.OverlapWidth > 0 AndAlso a.OverlapWidth = 0) Then
                Return b
            End If
        Else
            '
            ' 重複しないのがよい
            '
            If (a.OverlapWidth = 0) Then
                Return a
            ElseIf (b.OverlapWidth = 0) Then
                Return b
            ElseIf (a.OverlapWidth <= b.OverlapWidth) Then
                Return a
            Else
                Return b
            End If
        End If

        ' Prefers the candidate whose overlap mode matches this instance's when the two candidates
        ' differ in mode.
        If OverlapGoRound Then
            '
            ' 裏面と重複するのがよい
            '
            If (a.OverlapGoRound AndAlso Not b.OverlapGoRound) Then
                Return a
            ElseIf (b.OverlapGoRound AndAlso Not a.OverlapGoRound) Then
                Return b
            End If
        Else
            '
            ' 表面に乗る両面は避ける
            '
            If (Not a.OverlapGoRound AndAlso b.OverlapGoRound) Then
                Return a
            ElseIf (Not b.OverlapGoRound AndAlso a.OverlapGoRound) Then
                Return b
            End If
        End If

        '
        ' すべての項目が均等なとき、オーバーラップが小さい方
        '
        cp_frame = comp(OverlapWidth, a.OverlapWidth, b.OverlapWidth)
        ' OverlapWidth is a Single, so the Double overload runs. Equal distances pick a.
        If (cp_frame <= 0) Then
            Return a
        Else
            Return b
        End If
    End Function

    ''' <summary>
    ''' Compares absolute distances from base. Example: base 3, a 1, b 4 gives distances 2 and 1, so
    ''' the result is 1 and b is nearer.
    ''' </summary>
    Private Shared Function comp(ByVal base As Integer, ByVal a As Integer, ByVal b As Integer) As Integer
        Dim comp_round_a As Integer = Math.Abs(base - a)
        Dim comp_round_b As Integer = Math.Abs(base - b)
        If (comp_round_a < comp_round_b) Then
            Return -1
        ElseIf (comp_round_b < comp_round_a) Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same rule as the Integer overload for fractional values. Exactly equal distances return 0.
    ''' </summary>
    Private Shared Function comp(ByVal base As Double, ByVal a As Double, ByVal b As Double) As Integer
        Dim comp_round_a As Double = Math.Abs(base - a)
        Dim comp_round_b As Double = Math.Abs(base - b)
        If (comp_round_a < comp_round_b) Then
            Return -1
        ElseIf (comp_round_b < comp_round_a) Then
            Return 1
        Else
            Return 0
        End If
    End Function

End Class
