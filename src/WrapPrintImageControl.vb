' Previews and prints an image as one long strip cut into frames that are laid across one or more
' sheets, each sheet holding splitCount rows. SetPrintDocument, SetImage and the other setters
' store the inputs, recompute the limits through the CalcMax methods and CalcMinFrameRemainder,
' and clamp the current values to those limits. RefreshDrawingContext then works out the on-screen
' sheet rectangles and the source widths per frame. OnPaint and the PrintPage handler both call
' DrawPage, which copies slices from a bitmap holding the image twice. Print needs a document and
' an image set first; each PrintPage event then draws one sheet.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Public Class WrapPrintImageControl
    Inherits Control

#Region " Consts "

    ''' <summary>
    ''' Upper bound for splitCount, which CalcMaxSplitCount uses whatever the page or image size.
    ''' </summary>
    Public Const MAX_SPLIT_COUNT As Integer = 10

    '印刷プレビューPageBounds幅でのマージン
    Private Const PAGE_HORIZONTAL_MARGIN As Integer = 10
    Private Const PAGE_VERTICAL_MARGIN As Integer = 10

    '表示する時のPageBounds間の間隔
    Private Const DISPLAY_INTERVAL_BETWEEN_PAGES As Integer = 10

    '表示する時の印刷プレビューのマージン
    Private Const DISPLAY_HORIZONTAL_MARGIN As Integer = 20
    Private Const DISPLAY_VERTICAL_MARGIN As Integer = 20

    'プレビューの紙の影の描画オフセット
    Private Const SHADOW_OFFSET_X As Integer = 5
    Private Const SHADOW_OFFSET_Y As Integer = 5

#End Region

#Region " Members "

    ''' <summary>
    ''' Document whose PrintPage event drives printing; replaced only through SetPrintDocument.
    ''' </summary>
    Private targetDocument As PrintDocument

    '印刷するイメージ
    Private imageWidth As Integer
    Private imageHeight As Integer
    ''' <summary>
    ''' Width of one image copy divided by its height; it stays 0 until an image is set.
    ''' </summary>
    Private imageRatio As Double
    ''' <summary>
    ''' Holds the image twice, side by side, so a go-round slice that runs past imageWidth continues
    ''' from the image's start.
    ''' </summary>
    Private drawImage As Bitmap

    Private pageBounds As Rectangle
    Private pageMargins As Margins

    '分割する前のイメージ描画範囲
    Private drawBounds As Rectangle
    Private pageCount As Integer
    Private splitCount As Integer
    ''' <summary>
    ''' May be fractional: the part after the point is the last frame's width as a share of
    ''' drawBounds.Width.
    ''' </summary>
    Private frameCount As Double
    ''' <summary>
    ''' Print units that each frame repeats from the end of the previous frame.
    ''' </summary>
    Private overlapWidth As Integer
    ''' <summary>
    ''' When True the strip's end overlaps its start, so the last frame reads into the second copy
    ''' instead of being cut at imageWidth.
    ''' </summary>
    Private overlap_go_round As Boolean

    '表示する時の印刷プレビュー
    Private displayPageRect As RectangleF   'PageBounds
    Private displayDrawRect As RectangleF   'DrawBounds

    '印刷できないPageBoundsの描画用
    Private noPrintPageBrush As New HatchBrush(HatchStyle.DarkDownwardDiagonal, Color.DarkGray, Color.White)

    'コンテキスト計算用フィールド
    Private imageWidthPerFrame As Single
    ''' <summary>
    ''' Widths in source pixels of a full frame and of its overlap; CalcPageDrawingContext sets
    ''' them.
    ''' </summary>
    Private overlapWidthPerFrame As Single
    Private oneFrameRect As RectangleF
    ''' <summary>
    ''' Drawn image height within a row and the unused rest of that row; together they equal
    ''' oneFrameRect.Height.
    ''' </summary>
    Private frameDrawHeight As Single
    Private frameMarginHeight As Single

    '印刷実行用フィールド
    Private printLastPage As Integer
    ''' <summary>
    ''' Sheet number, starting at 1, that the next PrintPage event draws; printLastPage is the last
    ''' sheet to print.
    ''' </summary>
    Private nowPrintingIndex As Integer

    ''' <summary>
    ''' Count of leading sheets that receive at least one frame; later sheets are hatched in the
    ''' preview.
    ''' </summary>
    Private maxDrawPage As Integer

    'コンテキスト制限
    Private maxPageCount As Integer
    Private maxSplitCount As Integer
    Private maxFrameCount As Double
    Private maxOverlapWidth As Integer
    ''' <summary>
    ''' Smallest allowed fractional part of frameCount; 0 when there is no overlap.
    ''' </summary>
    Private minFrameRemainder As Double

#End Region


    ''' <summary>
    ''' Double buffering together with owner painting in WM_PAINT lets OnPaint draw off-screen,
    ''' which avoids flicker on redraw.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub


    Public Function GetMaxSizes() As WrapPrintMaxSizes
        Dim sizes As WrapPrintMaxSizes
        sizes.PageCount = Me.maxPageCount
        sizes.SplitCount = Me.maxSplitCount
        sizes.FrameCount = Me.maxFrameCount
        sizes.OverlapWidth = Me.maxOverlapWidth

        Return sizes
    End Function

    Public Function GetContext() As WrapPrintContext
        ' Nothing until both an image and page settings exist.
        If Me.drawImage Is Nothing OrElse Me.pageBounds.Width = 0 Then
            Return Nothing
        End If

        Dim context As New WrapPrintContext
        context.PageCount = pageCount
        context.SplitCount = splitCount
        context.FrameCount = frameCount
        context.OverlapWidth = overlapWidth
        context.OverlapGoRound = overlap_go_round
        Return context
    End Function

    Public Sub SetContext(ByVal context As WrapPrintContext)
        Me.pageCount = context.PageCount
        Me.splitCount = context.SplitCount
        Me.frameCount = context.FrameCount
        Me.overlapWidth = context.OverlapWidth
        Me.overlap_go_round = context.OverlapGoRound

        Me.RefreshDrawingContext()

        ' The overlap limit comes first because the page and frame limits use the clamped
        ' overlapWidth. The frame limit follows because it reads the clamped pageCount and
        ' splitCount, and the smallest fraction comes last because it adjusts the clamped frameCount.
        Me.CalcMaxOverlapWidth()
        Me.CalcMaxPageCount()
        Me.CalcMaxSplitCount()
        Me.CalcMaxFrameCount()
        Me.CalcMinFrameRemainder()
    End Sub

    Public Function GetPrintBounds() As Rectangle
        ' Empty until a document is attached, even if SetPageSettings was already called.
        If Me.targetDocument Is Nothing Then
            Return New Rectangle(0, 0, 0, 0)
        End If
        Return Me.drawBounds
    End Function

    Public Function GetImageSize(ByRef oWidth As Integer, ByRef oHeight As Integer) As Boolean
        If Me.drawImage Is Nothing Then
            Return False
        End If
        oWidth = Me.imageWidth
        oHeight = Me.imageHeight
        Return True
    End Function

    Public Function GetFrameCount() As Double
        Return Me.frameCount
    End Function


#Region " Setter "

    Public Sub SetPrintDocument(ByVal doc As PrintDocument)
        '印刷イベントの設定
        If Me.targetDocument IsNot Nothing Then
            ' Detach from the old document so it no longer advances this control's page counter.
            RemoveHandler Me.targetDocument.PrintPage, AddressOf Me.PrintPage
        End If
        Me.targetDocument = doc
        ' doc must not be Nothing, because the handler is attached to it and its
        ' DefaultPageSettings are read next.
        AddHandler Me.targetDocument.PrintPage, AddressOf Me.PrintPage

        '印刷マージンの設定
        Me.SetPageSettings(doc.DefaultPageSettings)
    End Sub

    ''' <summary>
    ''' drawBounds is derived as PrintPageEventArgs.MarginBounds is, so PrintPage's rectangle has
    ''' its size. The limits follow in the order SetContext uses.
    ''' </summary>
    Public Sub SetPageSettings(ByVal settings As PageSettings)
        Me.pageBounds = settings.Bounds
        Me.pageMargins = settings.Margins
        ' Example: Bounds 850 wide with left and right margins of 100 gives a drawBounds 650 wide
        ' that starts at x = 100.
        Me.drawBounds = New Rectangle(pageMargins.Left, pageMargins.Top, _
                                      pageBounds.Width - (pageMargins.Left + pageMargins.Right), _
                                      pageBounds.Height - (pageMargins.Top + pageMargins.Bottom))

        Me.CalcMaxOverlapWidth()
        Me.CalcMaxPageCount()
        Me.CalcMaxSplitCount()
        Me.CalcMaxFrameCount()
        Me.CalcMinFrameRemainder()
        Me.RefreshDrawingContext()
    End Sub

    Public Sub RefreshDrawingContext()
        Me.CalcDisplayPageRect()
        Me.CalcPageDrawingContext()
        Invalidate()
    End Sub

    Public Sub SetImage(ByVal img As Image)
        If img Is Nothing Then
            Throw New ArgumentException("img is nothing")
        End If
        Dim w As Integer = img.Width
        Dim h As Integer = img.Height
        ' Twice as wide, so DrawPage can read a slice that starts near the end and runs into the
        ' repeated copy.
        Dim drawImage As New Bitmap(w * 2, h)

        Dim g As Graphics = Graphics.FromImage(drawImage)
        g.DrawImage(img, 0, 0)
        g.DrawImage(img, w, 0)
        g.Dispose()

        ' The old bitmap is released only after the new one is built.
        If Me.drawImage IsNot Nothing Then
            Me.drawImage.Dispose()
        End If

        Me.drawImage = drawImage
        Me.imageWidth = w
        Me.imageHeight = h
        ' / on Integers gives a Double, so a 300 by 200 image gives 1.5.
        Me.imageRatio = Me.imageWidth / Me.imageHeight

        ' The overlap limit depends only on drawBounds, so it is not recomputed here.
        Me.CalcMaxPageCount()
        Me.CalcMaxSplitCount()
        Me.CalcMaxFrameCount()
        Me.RefreshDrawingContext()
    End Sub

    Public Sub SetPageCount(ByVal pageCount As Integer)
        If pageCount <= 0 Then
            Throw New ArgumentException("pageCount <= 0")
        End If
        ' A value above the limit is lowered, not rejected. The frame limit depends on pageCount,
        ' so it is recomputed.
        If Me.maxPageCount < pageCount Then
            pageCount = Me.maxPageCount
        End If

        Me.pageCount = pageCount
        Me.CalcMaxFrameCount()
        Me.RefreshDrawingContext()
    End Sub

    Public Sub SetSplitCount(ByVal splitCount As Integer)
        If splitCount <= 0 Then
            Throw New ArgumentException("splitCount <= 0")
        End If
        ' Lowered to maxSplitCount; the frame limit depends on splitCount.
        If Me.maxSplitCount < splitCount Then
            splitCount = Me.maxSplitCount
        End If

        Me.splitCount = splitCount
        Me.CalcMaxFrameCount()
        Me.RefreshDrawingContext()
    End Sub

    Public Sub SetFrameCount(ByVal frameCount As Double, _
                             Optional ByRef oMinFallback As Boolean = False, _
                             Optional ByRef oFallbackValue As Double = 0)
        If frameCount < 0 Then
            Throw New ArgumentException("frameCount < 0")
        End If
        If Me.maxFrameCount < frameCount Then
            frameCount = Me.maxFrameCount
        End If
        ' When minFrameRemainder is 0, oMinFallback keeps whatever value the caller passed.
        If minFrameRemainder > 0 Then
            oMinFallback = False
            ' Example: with minFrameRemainder 0.11, 3.1 becomes 3, oMinFallback is True and
            ' oFallbackValue is 3, while 3.2 is kept. The fraction is always dropped here, not
            ' rounded to the nearer allowed value.
            Dim remainder As Double = frameCount - Int(frameCount)
            If remainder > 0 AndAlso remainder <= Me.minFrameRemainder Then
                frameCount = Int(frameCount)
                oMinFallback = True
                oFallbackValue = frameCount
            End If
        End If

        Me.frameCount = frameCount
        Me.RefreshDrawingContext()
    End Sub

    Public Sub SetOverlapWidth(ByVal overlapWidth As Single, _
                               ByRef oFrameCountFallback As Boolean)
        If overlapWidth < 0 Then
            Throw New ArgumentException("overlapWidth < 0")
        End If
        If Me.maxOverlapWidth < overlapWidth Then
            overlapWidth = Me.maxOverlapWidth
        End If

        ' The Single argument is stored in an Integer field, so it is rounded.
        Me.overlapWidth = overlapWidth
        ' Overlap enters every limit, so all of them are recomputed in dependency order; the
        ' result reports whether frameCount was moved.
        Me.CalcMaxPageCount()
        Me.CalcMaxSplitCount()
        Me.CalcMaxFrameCount()
        oFrameCountFallback = Me.CalcMinFrameRemainder()
        Me.RefreshDrawingContext()
    End Sub

    Public Sub SetOverlapGoRound(ByVal goRound As Boolean)
        overlap_go_round = goRound
        ' Go-round changes how much strip length the overlap costs, so every limit is recomputed.
        Me.CalcMaxPageCount()
        Me.CalcMaxSplitCount()
        Me.CalcMaxFrameCount()
        Me.CalcMinFrameRemainder()
        Me.RefreshDrawingContext()
    End Sub

#End Region


#Region " DrawingContext "

    ''' <summary>
    ''' Sets pageCount so the image, scaled to splitCount rows per sheet, fits.
    ''' </summary>
    Private Sub CalcPaperCount()
        If drawImage Is Nothing Then
            Exit Sub
        End If
        If drawBounds.Width <= 0 Then
            Exit Sub
        End If

        Dim pageRatio As Double = drawBounds.Width / drawBounds.Height
        Dim ratio As Double = imageRatio / pageRatio
        ' ratio counts drawBounds-shaped areas along the image. Example: ratio 20 and splitCount 2
        ' give 20 / 4 = 5, so pageCount is 6.
        pageCount = Int(ratio / (CDbl(splitCount) * CDbl(splitCount))) + 1
    End Sub

    Private Sub CalcSplitCount()
        If drawImage Is Nothing Then
            Exit Sub
        End If
        If drawBounds.Width <= 0 Then
            Exit Sub
        End If

        Dim pageRatio As Double = drawBounds.Width / drawBounds.Height
        Dim ratio As Double = imageRatio / pageRatio
        ' Inverse of CalcPaperCount. Example: ratio 20 and pageCount 5 give the square root of 4,
        ' which is 2, so splitCount is 3.
        splitCount = Int(System.Math.Sqrt(ratio / pageCount)) + 1
    End Sub


    ''' <summary>
    ''' The pageCount sheets stand side by side at the one scale that fits them all in the control.
    ''' displayPageRect is the first sheet, and displayDrawRect is drawBounds inside it.
    ''' </summary>
    Private Sub CalcDisplayPageRect()
        Me.displayPageRect = RectangleF.Empty
        Me.displayDrawRect = RectangleF.Empty
        If Me.pageBounds.Width <= 0 OrElse Me.pageBounds.Height <= 0 OrElse Me.pageCount <= 0 Then
            Exit Sub
        End If

        ' Width left after the outer margins and the gaps between pageCount sheets.
        Dim areaWidth As Single = Me.Width - DISPLAY_HORIZONTAL_MARGIN * 2 - DISPLAY_INTERVAL_BETWEEN_PAGES * (Me.pageCount - 1)
        Dim areaHeight As Single = Me.Height - DISPLAY_VERTICAL_MARGIN * 2
        ' One scale for all sheets. Example: a 500 by 300 control, 2 sheets and bounds of 850 by
        ' 1100 give the smaller of 450/1700 and 260/1100, which is about 0.236.
        Dim scale As Single = Math.Min(areaWidth / (Me.pageBounds.Width * Me.pageCount), areaHeight / Me.pageBounds.Height)
        ' A control smaller than its margins gives a scale of 0 or below; both rectangles then
        ' stay empty and OnPaint draws only the border.
        If scale <= 0 Then Exit Sub

        Me.displayPageRect = New RectangleF(DISPLAY_HORIZONTAL_MARGIN, DISPLAY_VERTICAL_MARGIN, _
                                            Me.pageBounds.Width * scale, Me.pageBounds.Height * scale)
        Me.displayDrawRect = New RectangleF(Me.displayPageRect.Left + Me.drawBounds.Left * scale, _
                                            Me.displayPageRect.Top + Me.drawBounds.Top * scale, _
                                            Me.drawBounds.Width * scale, Me.drawBounds.Height * scale)
    End Sub

    ''' <summary>
    ''' Sets the strip slot, the strip height at which frameCount frames hold the whole image (never
    ''' above the slot), the source widths per frame and the sheets that get a frame.
    ''' </summary>
    Private Sub CalcPageDrawingContext()
        Me.maxDrawPage = 0
        If Me.drawImage Is Nothing OrElse Me.drawBounds.Width <= 0 OrElse Me.frameCount <= 0 Then
            Exit Sub
        End If

        ' One row slot: the full drawable width and 1/splitCount of its height.
        Me.oneFrameRect = New RectangleF(0, 0, Me.drawBounds.Width, CSng(Me.drawBounds.Height / Me.splitCount))

        ' n whole frames that each add width less overlap, then the last, possibly partial, one.
        ' The same rule as CalcMaxFrameCount, so at maxFrameCount the strip fills its slot.
        Dim n As Integer = CInt(Math.Ceiling(Me.frameCount)) - 1
        ' Example: width 100, overlap 10 and frameCount 2.5 give n = 2 and 2*90 + 0.5*100 = 230,
        ' or 220 with go-round.
        Dim imageLength As Double = n * (Me.drawBounds.Width - Me.overlapWidth) + (Me.frameCount - n) * Me.drawBounds.Width
        If Me.overlap_go_round Then
            imageLength -= Me.overlapWidth
        End If
        ' Height at which the image's aspect ratio spans exactly imageLength, capped at the slot
        ' height.
        Me.frameDrawHeight = CSng(Math.Min(imageLength / Me.imageRatio, Me.oneFrameRect.Height))
        Me.frameMarginHeight = Me.oneFrameRect.Height - Me.frameDrawHeight

        ' Source pixels per print unit; it turns both per-frame widths into source-pixel widths.
        Dim toImage As Double = Me.imageHeight / Me.frameDrawHeight
        Me.imageWidthPerFrame = CSng(Me.drawBounds.Width * toImage)
        Me.overlapWidthPerFrame = CSng(Me.overlapWidth * toImage)

        ' DrawPage puts frame p + pageCount * (s - 1) on sheet p.
        Me.maxDrawPage = Math.Min(Me.pageCount, n + 1)
    End Sub

    ''' <summary>
    ''' 0 when there is no image, no drawable width or no frames.
    ''' </summary>
    Public Function GetPrintableMaxPage() As Integer
        Return maxDrawPage
    End Function

    Public Sub Print()
        If targetDocument Is Nothing Then
            Throw New InvalidOperationException("targetDocument Is Nothing")
        End If
        If Me.drawImage Is Nothing Then
            Throw New InvalidOperationException("targetImage Is Nothing")
        End If

        ' AllPages prints the sheets that have frames; SomePages takes FromPage and ToPage as they
        ' are given.
        Select Case targetDocument.PrinterSettings.PrintRange
            Case PrintRange.AllPages
                Me.nowPrintingIndex = 1
                Me.printLastPage = maxDrawPage
            Case PrintRange.SomePages
                Me.nowPrintingIndex = targetDocument.PrinterSettings.FromPage
                Me.printLastPage = targetDocument.PrinterSettings.ToPage
        End Select
        Try
            ' Raises PrintPage once per sheet. An exception is shown in a message box and not
            ' rethrown.
            targetDocument.Print()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Application.ProductName)
        End Try
    End Sub

    Private Sub PrintPage(ByVal sender As Object, _
                          ByVal e As PrintPageEventArgs)
        Logger.VerboseLog("PrintPage: index=" & Me.nowPrintingIndex.ToString _
                         & ", PageBounds=" & e.PageBounds.ToString _
                         & ", VisibleClipBounds=" & e.Graphics.VisibleClipBounds.ToString _
                         & ", MarginBounds=" & e.MarginBounds.ToString)

        'MarginBoundsの位置を0,0に移動する
        Dim printRectangle As RectangleF = e.MarginBounds
        printRectangle.Offset(-printRectangle.Left, -printRectangle.Top)

        ' The rectangle is the size of drawBounds, so DrawPage's previewScale is 1 when printing.
        Me.DrawPage(Me.nowPrintingIndex, e.Graphics, printRectangle)

        Me.nowPrintingIndex += 1
        ' PrintDocument raises PrintPage again while this is True.
        e.HasMorePages = (Me.nowPrintingIndex <= Me.printLastPage)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Only the screen rectangles depend on the control size; the frame widths are unchanged.
        Me.CalcDisplayPageRect()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        'コントロール境界線描画。
        e.Graphics.DrawRectangle(Pens.DarkGray, New Rectangle(0, 0, Bounds.Width - 1, Bounds.Height - 1))

        ' With no image or no room on screen, only the border is drawn.
        If Me.drawImage Is Nothing OrElse Me.displayPageRect.Width <= 0 OrElse Me.displayPageRect.Height <= 0 Then Exit Sub
        If Me.pageBounds.Width <= 0 OrElse Me.pageBounds.Height <= 0 Then Exit Sub

        If Me.pageCount <= 0 Then Exit Sub
        If Me.splitCount <= 0 Then Exit Sub

        Dim pageIndex As Integer
        For pageIndex = 1 To Me.pageCount
            '描画位置オフセット
            Dim offset As Single = (Me.displayPageRect.Width + DISPLAY_INTERVAL_BETWEEN_PAGES) * (pageIndex - 1)
            'PageBounds計算
            Dim dstPageBounds As RectangleF = Me.displayPageRect
            ' Sheet p moves right by p - 1 sheet widths plus gaps, and its drawable area moves
            ' with it.
            dstPageBounds.Offset(offset, 0)
            'DrawBounds計算
            Dim dstDrawBounds As RectangleF = Me.displayDrawRect
            dstDrawBounds.Offset(offset, 0)

            Dim shadowRect As RectangleF = dstPageBounds
            ' The shadow is drawn first, so the sheet covers all of it except the lower-right
            ' edge.
            shadowRect.Offset(SHADOW_OFFSET_X, SHADOW_OFFSET_Y)
            e.Graphics.FillRectangle(Brushes.DarkGray, shadowRect)

            ' A sheet past maxDrawPage gets no frame, so it is hatched instead.
            If pageIndex <= Me.maxDrawPage Then
                '紙描画
                e.Graphics.FillRectangle(Brushes.White, dstPageBounds)
                'フレーム描画
                DrawPage(pageIndex, e.Graphics, dstDrawBounds)
            Else
                e.Graphics.FillRectangle(Me.noPrintPageBrush, dstPageBounds)
            End If

            'ページ境界線描画
            e.Graphics.DrawRectangle(Pens.Black, dstPageBounds.Left, dstPageBounds.Top, dstPageBounds.Width, dstPageBounds.Height)
        Next
    End Sub

#End Region


#Region " Calc Context "

    ''' <summary>
    ''' 設定可能な最大のページ数を設定する。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcMaxPageCount()
        ' Length of the image at full drawable height, divided by the width each sheet adds after
        ' overlap, rounded up.
        Try
            '縦幅の計算※処理簡略化のために横幅は含めない。
            Dim h As Integer = drawBounds.Height * imageRatio
            If overlap_go_round = False Then
                h -= overlapWidth
            End If

            '横幅の計算
            Dim w As Integer = drawBounds.Width - overlapWidth
            ' Example: height 1000, ratio 3 and overlap 100 without go-round give 2900; width 800
            ' gives 700, and 2900 / 700 rounded up is 5.
            maxPageCount = Math.Ceiling(h / w)

            'DrawBounds幅がオーバーラップより狭い場合
            If maxPageCount <= 0 Then maxPageCount = 1
        Catch ex As Exception
            ' A width equal to the overlap makes the ceiling infinite or NaN; converting that to
            ' Integer overflows and ends up here.
            maxPageCount = 1
        End Try

        'ページ数が現在値より少ない場合は位置を調節。
        If Me.maxPageCount < Me.pageCount Then
            Me.pageCount = Me.maxPageCount
        End If
    End Sub

    'MaxPageCount計算後に計算する。
    Private Sub CalcMaxSplitCount()
        ' A fixed limit; only the current splitCount is clamped to it.
        maxSplitCount = MAX_SPLIT_COUNT

        'ページ数が現在値より少ない場合は位置を調節。
        If Me.maxSplitCount < Me.splitCount Then
            Me.splitCount = Me.maxSplitCount
        End If
    End Sub

    'MaxSplitCount計算後に計算する。
    Private Sub CalcMaxFrameCount()
        '最大のコマ数を計算する。
        Try
            ' Strip length when every slot on every sheet is filled, with overlaps counted once.
            Dim normalWidth As Integer = drawBounds.Width - overlapWidth
            Dim fullWidth As System.Single = normalWidth * pageCount * splitCount
            If overlap_go_round = False Then
                fullWidth += overlapWidth
            End If
            Dim oneFrameHeight As System.Single = drawBounds.Height / splitCount
            Dim ratio As Double = fullWidth / oneFrameHeight

            '全体がpageMargins範囲なら。
            If ratio <= imageRatio Then
                ' At row height the image is at least as long as all slots together, so every slot
                ' can hold a full frame.
                maxFrameCount = pageCount * splitCount
            Else
                'splitした1frameの幅
                Dim oneFrameWidth As System.Single = oneFrameHeight * imageRatio
                If normalWidth < oneFrameWidth AndAlso overlapWidth > 0 Then
                    'ページカウントを除く幅
                    Dim remainWidth As System.Single = oneFrameWidth - (normalWidth * Int(oneFrameWidth / normalWidth))
                    Dim remainder As System.Single = remainWidth
                    If remainWidth <= overlapWidth Then
                        If overlap_go_round Then
                            remainder += overlapWidth
                            ' Example: width 100, overlap 10 and image width 250 give 2 + 80/100 =
                            ' 2.8; CalcPageDrawingContext gives 260 - 10 = 250.
                            maxFrameCount = Int(oneFrameWidth / normalWidth) + remainder / drawBounds.Width
                        Else
                            ' Example: image width 185 gives 1 + 95/100 = 1.95 and not 2.05. Both
                            ' cover 185, but a last frame 5 wide would be narrower than the
                            ' overlap it repeats.
                            maxFrameCount = (Int(oneFrameWidth / normalWidth) - 1) + (normalWidth + remainder) / drawBounds.Width
                        End If
                    Else
                        If overlap_go_round Then
                            remainder += overlapWidth
                        End If
                        ' Example: image width 250 without go-round gives 2 + 70/100 = 2.7, and
                        ' 2*90 + 70 = 250 fills the slot.
                        maxFrameCount = Int(oneFrameWidth / normalWidth) + remainder / drawBounds.Width
                    End If

                    ' Never more frames than there are slots.
                    If pageCount * splitCount < maxFrameCount Then
                        maxFrameCount = pageCount * splitCount
                    End If
                Else
                    ' With no overlap, or an image shorter than one step, frames are plain widths:
                    ' 250 / 100 = 2.5.
                    maxFrameCount = oneFrameWidth / drawBounds.Width
                End If
            End If
        Catch ex As Exception
            frameCount = maxFrameCount
        End Try

        'コマ数が現在値より少ない場合は位置を調節。
        If Me.maxFrameCount < Me.frameCount Then
            Me.frameCount = Me.maxFrameCount
        End If
    End Sub

    Private Sub CalcMaxOverlapWidth()
        ' Converted to Integer. MAX_OVERLAP_SCALE sets the share of drawable width.
        maxOverlapWidth = drawBounds.Width * MAX_OVERLAP_SCALE

        If Me.maxOverlapWidth < Me.overlapWidth Then
            Me.overlapWidth = Me.maxOverlapWidth
        End If
    End Sub

    Private Function CalcMinFrameRemainder() As Boolean
        ' Without drawable width the fraction can't be formed, and minFrameRemainder keeps its old
        ' value.
        If Me.drawBounds.Width = 0 Then Return False

        If Me.overlapWidth > 0 Then
            If Me.overlap_go_round Then
                ' The last frame must exceed the overlap by one unit, or by twice the overlap with
                ' go-round. Example: width 100 and overlap 10 give 0.21, or 0.11 without go-round.
                Me.minFrameRemainder = (overlapWidth * 2 + 1) / Me.drawBounds.Width
            Else
                Me.minFrameRemainder = (overlapWidth + 1) / Me.drawBounds.Width
            End If
        Else
            Me.minFrameRemainder = 0
        End If

        Dim remainder As Double = frameCount - Math.Floor(frameCount)
        ' A fraction below the minimum moves to the nearer allowed value. With a minimum of 0.11,
        ' 2.04 becomes 2 and 2.08 becomes 2.11.
        If remainder > 0 AndAlso remainder < minFrameRemainder Then
            Dim gap As Double = minFrameRemainder - remainder
            If remainder < gap Then
                Me.frameCount = Math.Floor(frameCount)
            Else
                Me.frameCount = Math.Floor(frameCount) + minFrameRemainder
            End If
            Return True
        End If
        Return False
    End Function

#End Region


#Region " Draw "

    ''' <summary>
    ''' Draws each frame of sheet pageNumber into dstPageBounds, one frame per row.
    ''' </summary>
    Private Sub DrawPage(ByVal pageNumber As Integer, _
                         ByVal g As Graphics, _
                         ByVal dstPageBounds As RectangleF)
        'フレーム描画処理
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        '印刷中の幅から表示中の幅への倍率
        Dim previewScale As Single = dstPageBounds.Width / oneFrameRect.Width

        Dim splitIndex As Integer
        For splitIndex = 1 To splitCount
            'fIndex番目の領域
            Dim fIndex As Integer = pageNumber + (pageCount * (splitIndex - 1))
            '描画できるコマ数
            Dim frame As Single = CSng(frameCount - (fIndex - 1))
            ' Later rows hold higher frame numbers, so once one is empty every later one is too.
            If frame <= 0 Then
                Exit Sub
            ElseIf frame > 1 Then
                frame = 1
            End If

            'PageBoundsの幅を考慮した場合のソース矩形とデスティネーション矩形を求める
            Dim srcPosX As Single = (imageWidthPerFrame - overlapWidthPerFrame) * (fIndex - 1)
            Dim srcWidth As Single = imageWidthPerFrame * frame
            Dim srcToPoint As Single = srcPosX + srcWidth
            If overlap_go_round = False Then
                'PageBounds幅にキャンセルされる場合。
                If Me.imageWidth < srcToPoint Then
                    srcWidth = Me.imageWidth - srcPosX
                    frame = srcWidth / imageWidthPerFrame
                End If
            End If
            Dim srcRect As New RectangleF(srcPosX, 0, srcWidth, Me.imageHeight)
            ' Row s starts s - 1 slot heights down. A partial last frame is narrower on the sheet
            ' in proportion to its fraction.
            Dim dstRect As New RectangleF(dstPageBounds.Left, _
                                          dstPageBounds.Top + (frameDrawHeight + frameMarginHeight) * (splitIndex - 1) * previewScale, _
                                          dstPageBounds.Width * frame, _
                                          frameDrawHeight * previewScale)

            g.DrawImage(Me.drawImage, dstRect, srcRect, GraphicsUnit.Pixel)
        Next
    End Sub

#End Region

End Class
