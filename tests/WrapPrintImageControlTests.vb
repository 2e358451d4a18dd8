Imports System.Drawing.Printing
Imports wrap_printer

<Collection("UI")>
Public Class WrapPrintImageControlTests
    ''' <summary>
    ''' A control joined to a landscape document as the form joins it, holding a 6000 x 400 image
    ''' whose left half is red and right half blue.
    ''' </summary>
    Private Shared Function NewPrinter(ByVal doc As PrintDocument) As WrapPrintImageControl
        Dim printer As New WrapPrintImageControl()
        doc.DefaultPageSettings.Landscape = True
        printer.SetPrintDocument(doc)
        Using img As New Bitmap(6000, 400)
            Using g As Graphics = Graphics.FromImage(img)
                g.FillRectangle(Brushes.Red, 0, 0, 3000, 400)
                g.FillRectangle(Brushes.Blue, 3000, 0, 3000, 400)
            End Using
            printer.SetImage(img)
        End Using
        Return printer
    End Function

    Private Shared Function Context(ByVal pages As Integer, ByVal splits As Integer, ByVal frames As Double) As WrapPrintContext
        Return New WrapPrintContext With {.PageCount = pages, .SplitCount = splits, .FrameCount = frames}
    End Function

    <Fact>
    Public Sub ChooseLayout_EveryOptionFillsItsSheets()
        Dim printer As WrapPrintImageControl = NewPrinter(New PrintDocument())
        Dim width, height As Integer
        Assert.True(printer.GetImageSize(width, height))

        Dim options As List(Of WrapPrintContext) = WrapPrintContext.LineUpInitialOptions(width, height, printer.GetPrintBounds())

        Assert.NotEmpty(options)
        For Each [option] As WrapPrintContext In options
            printer.SetContext([option])
            Assert.True([option].PageCount >= 1, [option].ToString())
            Assert.Equal([option].PageCount, printer.GetPrintableMaxPage())
        Next

        ' Of two overlap options with the same counts, the narrower overlap sorts first.
        Dim narrow As WrapPrintContext = Context(2, 2, 4)
        narrow.OverlapWidth = 10
        Dim wide As WrapPrintContext = Context(2, 2, 4)
        wide.OverlapWidth = 20
        Assert.Equal(-1, narrow.CompareTo(wide))
        Assert.Equal(1, wide.CompareTo(narrow))
        Assert.Equal(0, wide.CompareTo(wide))
    End Sub

    ''' <summary>Red or blue: the colour of the first inked pixel of a row, from the left or the right.</summary>
    Private Shared Function InkAt(ByVal page As Bitmap, ByVal y As Integer, ByVal fromRight As Boolean) As Color
        For i As Integer = 0 To page.Width - 1
            Dim c As Color = page.GetPixel(If(fromRight, page.Width - 1 - i, i), y)
            If c.R < 200 OrElse c.G < 200 OrElse c.B < 200 Then Return Color.FromArgb(c.R, 0, c.B)
        Next
        Return Color.Empty
    End Function

    ''' <summary>The rows just inside the first and the last strip of a sheet.</summary>
    Private Shared Function StripRows(ByVal page As Bitmap) As Integer()
        Dim rows As New List(Of Integer)
        For y As Integer = 0 To page.Height - 1
            If InkAt(page, y, False) <> Color.Empty Then rows.Add(y)
        Next
        Return {rows.First() + 2, rows.Last() - 2}
    End Function

    <Fact>
    Public Sub Print_PrintsEverySheetWithFramesInOrder()
        Dim doc As New PrintDocument()
        Dim preview As New PreviewPrintController()
        doc.PrintController = preview
        Dim printer As WrapPrintImageControl = NewPrinter(doc)
        printer.SetContext(Context(2, 2, 4))

        printer.Print()

        Dim pages As PreviewPageInfo() = preview.GetPreviewPageInfo()
        Assert.Equal(2, printer.GetPrintableMaxPage())
        Assert.Equal(2, pages.Length)
        Dim first As New Bitmap(pages(0).Image)
        Dim last As New Bitmap(pages(1).Image)
        Dim firstRows As Integer() = StripRows(first)
        Dim lastRows As Integer() = StripRows(last)
        ' Frame 1 starts the image, frame 3 (sheet 1, second strip) starts its blue half, and
        ' frame 4 (sheet 2, second strip) ends it.
        Assert.Equal(Color.FromArgb(255, 0, 0), InkAt(first, firstRows(0), False))
        Assert.Equal(Color.FromArgb(0, 0, 255), InkAt(first, firstRows(1), False))
        Assert.Equal(Color.FromArgb(255, 0, 0), InkAt(last, lastRows(0), True))
        Assert.Equal(Color.FromArgb(0, 0, 255), InkAt(last, lastRows(1), True))
    End Sub

    <Fact>
    Public Sub Layout_SheetsFollowTheFramesAndLimitsFollowThePaper()
        Dim doc As New PrintDocument()
        Dim printer As WrapPrintImageControl = NewPrinter(doc)

        printer.SetContext(Context(3, 1, 1.5))
        Assert.Equal(2, printer.GetPrintableMaxPage())
        printer.SetFrameCount(0)
        Assert.Equal(0, printer.GetPrintableMaxPage())

        Dim landscape As WrapPrintMaxSizes = printer.GetMaxSizes()
        Dim portrait As PageSettings = CType(doc.DefaultPageSettings.Clone(), PageSettings)
        portrait.Landscape = False
        printer.SetPageSettings(portrait)
        Assert.NotEqual(landscape, printer.GetMaxSizes())
    End Sub
End Class
