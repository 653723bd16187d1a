Imports VelbeRel

''' <summary>
''' Under Mono PrinterSettings.CreateMeasurementGraphics is not implemented, so text measuring
''' shows its error box and measures 0; the tests close those boxes.
''' </summary>
Public Class PrintPreviewTests

    ''' <summary>
    ''' Builds a grid with one column per given width and fills each row with texts like r1c0. The
    ''' grid keeps its default new-row placeholder, which one test turns off.
    ''' </summary>
    Private Shared Function NewGrid(ByVal rows As Integer, ByVal widths() As Integer) As DataGridView
        Dim grid As New DataGridView
        For c As Integer = 0 To widths.Length - 1
            grid.Columns.Add("C" & c, "Column " & c)
            grid.Columns(c).Width = widths(c)
        Next
        For r As Integer = 1 To rows
            grid.Rows.Add(Enumerable.Range(0, widths.Length).Select(Function(c) CObj("r" & r & "c" & c)).ToArray())
        Next
        Return grid
    End Function

    ' Fields: 1 title, 3 printer, 5 orientation, 6 height and 7 width in inches, 8 to 11 margins,
    ' 13 page numbers, 16 shrink to fit, 17 and 18 the pages.
    Private Shared Function Settings(ByVal orientation As String, ByVal height As String, ByVal shrink As Boolean, ByVal pageTo As String, Optional ByVal pageFrom As String = "1") As String
        ' The fields are comma-separated in the positions listed above, so field 0 is empty and
        ' the width is fixed at 8 inches. The first test's 800 by 400 image for 8 by 4 inches
        ' shows 100 pixels per inch, so the height argument sets the image height.
        Return ",Customers,,PDF,," & orientation & "," & height & ",8,0.5,0.5,0.2,0.2,True,False,False,," & shrink & "," & pageFrom & "," & pageTo & ",1,"
    End Function

    Private Shared Function Preview(ByVal grid As DataGridView, ByVal settings As String) As PrintPreview
        Dim form As New PrintPreview
        form.PrintSettings = settings
        form.CompanyName = "VelbeRel Traders"
        form.CompanyAdd1 = "12 Market Road"
        form.FooterText = "End of list"
        form.LoadGrid(grid)
        form.ApplyPrintAttributes()
        Return form
    End Function

    Private Shared Function Shown(ByVal form As PrintPreview) As List(Of String)
        Dim document = Dialogs.Find(Of PictureBox)(form, "Document")
        ' Dialogs.Run collects the texts of message boxes raised while the form is up. Pump keeps
        ' handling events until the first page image is set or its limit runs out.
        Return Dialogs.Run(Sub()
                               form.Show()
                               Dialogs.Pump(10000, Function() document.Image IsNot Nothing)
                           End Sub)
    End Function

    <Fact>
    Public Sub PreviewPagesThroughTheGrid()
        Dim form As PrintPreview = Preview(NewGrid(60, {100, 150, 120}), Settings("Portrait", "4", False, "END"))
        Shown(form)
        Dim document = Dialogs.Find(Of PictureBox)(form, "Document")
        Dim page = Dialogs.Find(Of TextBox)(form, "txtPageNo")
        Dim first As Image = document.Image
        Assert.Equal(New Size(800, 400), first.Size)
        Assert.Equal("1", page.Text)

        ' PictureBox has no PerformClick, so the protected OnClick is raised by name to act as a
        ' user click.
        Dim click = Sub(name As String) Dialogs.Raise(Dialogs.Find(Of PictureBox)(form, name), "OnClick", EventArgs.Empty)
        click("picNextPage")
        Assert.Equal("2", page.Text)
        ' Moving to page 2 puts a different image object in the picture box.
        Assert.NotSame(first, document.Image)
        click("picLastPage")
        Dim last As Integer = CInt(page.Text)
        Dim lastImage As Image = document.Image
        ' Sixty rows on 4-inch pages need at least four pages, and the upper bound allows one row
        ' per page.
        Assert.InRange(last, 4, 60)
        ' On the last page Next changes neither the number nor the image object. Returning to page
        ' 1 gives back the very same image, so drawn pages are stored rather than redrawn.
        click("picNextPage")
        Assert.Equal(last.ToString(), page.Text)
        Assert.Same(lastImage, document.Image)
        click("picPreviousPage")
        Assert.Equal((last - 1).ToString(), page.Text)
        click("picFirstPage")
        Assert.Equal("1", page.Text)
        Assert.Same(first, document.Image)
        click("picPreviousPage")
        Assert.Equal("1", page.Text)
        Assert.Same(first, document.Image)
        ' The first page is white with the company name drawn in black near its top.
        Using picture As New Bitmap(first)
            ' Pixel (5, 395) lies in the bottom-left margin. The second check scans rows 20 to 39
            ' across the full width for any pixel whose red channel is under 100.
            Assert.Equal(Color.White.ToArgb(), picture.GetPixel(5, 395).ToArgb())
            Assert.Contains(Enumerable.Range(0, 800).SelectMany(Function(x) Enumerable.Range(20, 20).Select(Function(y) picture.GetPixel(x, y).R)), Function(red) red < 100)
        End Using

        ' The print button sends the page on screen to the printer.
        Dim before As Integer = PdfCount()
        click("picPrint")
        ' The test waits until the count grows, then asserts exactly one more file, which shows
        ' only the page on screen was printed.
        Dialogs.Pump(20000, Function() PdfCount() > before)
        Assert.Equal(before + 1, PdfCount())
        form.Close()
    End Sub

    <Fact>
    Public Sub PreviewOfOneRowFillingThePageWithAnEmptyValue()
        Dim grid As DataGridView = NewGrid(1, {100, 150})
        ' Without this the placeholder row would follow, and the one data row would not end the
        ' grid.
        grid.AllowUserToAddRows = False
        ' A 400-pixel row equals the 4-inch page height, so the row alone fills the page. The
        ' DBNull cell checks that an empty value draws without an error box naming PrintRow.
        grid.Rows(0).Height = 400
        grid(1, 0).Value = DBNull.Value
        Dim form As PrintPreview = Preview(grid, Settings("Portrait", "4", False, "END"))
        Assert.DoesNotContain(Shown(form), Function(text) text.Contains("PrintRow"))
        ' The row ends the grid, so its page, footer included, is stored once.
        Dialogs.Raise(Dialogs.Find(Of PictureBox)(form, "picLastPage"), "OnClick", EventArgs.Empty)
        Assert.Equal("1", Dialogs.Find(Of TextBox)(form, "txtPageNo").Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub ShrinkToFitAndLandscapeResizeThePage()
        ' Columns of 1000 and margins of 100 on a page 800 wide: the page grows by 37.5%.
        Dim form As PrintPreview = Preview(NewGrid(3, {500, 500}), Settings("Portrait", "11.69", True, "END"))
        Shown(form)
        ' 1100 is 800 × 1.375, and 1607 is 1169 × 1.375 rounded down, 1169 coming from 11.69
        ' inches at 100 pixels per inch.
        Assert.Equal(New Size(1100, 1607), Dialogs.Find(Of PictureBox)(form, "Document").Image.Size)
        form.Close()

        form = Preview(NewGrid(3, {100}), Settings("Landscape", "11.69", False, "END"))
        Dim document = Dialogs.Find(Of PictureBox)(form, "Document")
        ' Landscape swaps the sides: the 11.69-inch height becomes the 1169 width and the 8-inch
        ' width becomes the 800 height. The picture box already has this size before the form is
        ' shown.
        Assert.Equal(New Size(1169, 800), document.Size)
        Shown(form)
        Assert.Equal(New Size(1169, 800), document.Image.Size)
        form.Close()
    End Sub

    ''' <summary>The PDF files that the PDF printer has written so far.</summary>
    Private Shared Function PdfCount() As Integer
        ' The printer writes into the folder named by PDF_DIR, and a missing folder counts as zero
        ' files.
        Dim folder As String = Environment.GetEnvironmentVariable("PDF_DIR")
        Return If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.pdf").Length, 0)
    End Function

    <Fact>
    Public Sub PrinterModeSendsThePagesAndCloses()
        Dim before As Integer = PdfCount()
        ' Page 2 alone.
        Dim form As PrintPreview = Preview(NewGrid(60, {100, 150}), Settings("Portrait", "4", False, "2", "2"))
        ' In printer mode the form prints and closes itself, so the pump waits for disposal rather
        ' than for an image.
        form.PrintMode = PrintPreview.Print_Mode.Printer
        Dim texts = Dialogs.Run(Sub()
                                    form.Show()
                                    Dialogs.Pump(15000, Function() form.IsDisposed)
                                End Sub)
        Assert.True(form.IsDisposed)
        ' No error box naming PrintImage or picPrint_Click may appear while printing.
        Assert.DoesNotContain(texts, Function(text) text.Contains("PrintImage") Or text.Contains("picPrint_Click"))
        Dialogs.Pump(20000, Function() PdfCount() > before)
        ' The extra pump gives any second file time to appear, so the equality check would catch
        ' more than the one requested page.
        Dialogs.Pump(3000)
        Assert.Equal(before + 1, PdfCount())
    End Sub
End Class
