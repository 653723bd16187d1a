' Renders the rows of a DataGridView into page-sized bitmaps, each with a centred heading block,
' optional title lines, column headings, rule lines, and a footer and page number. The pages then
' go either to a scrollable on-screen preview with first, previous, next and last buttons, or
' straight to a printer. The caller sets PrintSettings and the company and footer texts, calls
' LoadGrid so TotalColWidth is known, and then calls ApplyPrintAttributes, which parses the
' settings, applies shrink-to-fit and landscape, and sizes the viewer. On the first Activated
' event a one-shot timer calls StartPrinting and then LoadPreview, which draws through PrintRow,
' CentrePrint, LeftPrint and RightPrint. In Printer mode each finished page passes through
' Document.Image to PrintImage and the PrintPage handler; in Preview mode the pages collect in
' ImageList.
Imports System.Drawing.Printing
Imports System.ComponentModel
Public Class PrintPreview

    'function and declarations
    'Interfaces to make screenshots.
    'Declarations for BitBlt API
    Private Declare Auto Function GetWindowDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    'Declarations for paint ScreenShot
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Preview pages, stored from index 1 with index 0 left empty, so UBound(ImageList) is the
    ''' number of pages kept and a page number can be used directly as an index.
    ''' </summary>
    Private ImageList() As Bitmap
    'declarations
    Private PrinterAttributes As String
    Private Pr_Footer As String

    Private Title1 As String
    Private Title2 As String
    Private PrinterName As String
    ''' <summary>
    ''' Page size in the units of the settings times 100 (defaults 1169 by 800); after shrink-to-fit
    ''' these hold the scaled size at which each page bitmap is created.
    ''' </summary>
    Private PageHeight As Integer
    Private PageWidth As Integer
    ''' <summary>
    ''' The margins are also stored times 100 and scaled by shrink-to-fit together with the page
    ''' size.
    ''' </summary>
    Private LeftMargin As Long
    Private RightMargin As Long
    Private TopMargin As Long
    Private BottomMargin As Long
    Private PrintPageNo As Boolean
    Private ShrinktoFit As Boolean
    Private PrintOrientation As String
    Private PrintGridLines As Boolean
    Private PageFrom As Integer
    ''' <summary>
    ''' A value of 10000 stands for the settings word "END", meaning no upper page limit.
    ''' </summary>
    Private PageTo As Integer
    Private NoofCopies As Integer
    ''' <summary>
    ''' Set on the first activation so that rendering starts only once, however often the form is
    ''' reactivated.
    ''' </summary>
    Private fblnLoad As Boolean
    Private PrintOutLine As Boolean
    Private PrintingMode As Integer
    Private Pr_CompanyName As String
    Private Pr_CompanyAdd1 As String
    Private Pr_CompanyAdd2 As String
    Private Pr_CompanyAdd3 As String
    Private Pr_CompanyAdd4 As String
    ''' <summary>
    ''' Sum of every grid column width from LoadGrid, including the columns of width 10 or less that
    ''' PrintRow skips; shrink-to-fit compares it with the printable width.
    ''' </summary>
    Private TotalColWidth As Integer
    ''' <summary>
    ''' Positive when the columns are narrower than the printable width, negative when they are
    ''' wider, in which case the page size grows instead of shrinking.
    ''' </summary>
    Private ShrinkPercentage As Single
    ''' <summary>
    ''' Page size before shrink-to-fit, but swapped for landscape; it sizes the on-screen Document
    ''' control and the printer paper.
    ''' </summary>
    Private OriginalPageHeight As Long
    Private OriginalPageWidth As Long
    ''' <summary>
    ''' Height of the letter "A" in the grid font, measured in points on the printer graphics;
    ''' PrintRow uses it to centre text vertically in each row.
    ''' </summary>
    Private AdjustPosition As Integer

    ''' <summary>
    ''' Carries the finished bitmap from PrintImage to the PrintPage handler.
    ''' </summary>
    Private m_PrintBitmap As Bitmap
    ''' <summary>
    ''' Declared WithEvents so that m_PrintDocument_PrintPage fires; PrintImage replaces it with a
    ''' new PrintDocument on every call.
    ''' </summary>
    Private WithEvents m_PrintDocument As PrintDocument

    ''' <summary>
    ''' Grid being rendered; LoadGrid must set it before the timer starts LoadPreview.
    ''' </summary>
    Private SourceGrid As DataGridView

    Public Enum Print_Mode
        Printer = 1
        Preview = 2
    End Enum
    ''' <summary>
    ''' Printer mode moves the form off screen, minimises it and closes it after the last page;
    ''' Preview mode keeps the pages for browsing.
    ''' </summary>
    Public Property PrintMode() As Print_Mode
        Get
            Return PrintingMode
        End Get
        Set(ByVal Mode As Print_Mode)
            PrintingMode = Mode
        End Set
    End Property
    ''' <summary>
    ''' Parses PrinterAttributes by position: 1-2 titles, 3 printer name, 5 orientation, 6-7 height
    ''' and width, 8-11 left, right, top and bottom margins, 12 grid lines, 13 page numbers, 14
    ''' outline, 16 shrink-to-fit, 17-18 page range, 19 copies.
    ''' </summary>
    Public Sub ApplyPrintAttributes()
        Try
            Dim ptemp As Long
            Dim ParVal() As String
            ParVal = Split(PrinterAttributes, ",")


            ' Each field n is read only when UBound exceeds n, that is, when at least one more
            ' field follows it; otherwise the field keeps its old value or takes the default in
            ' the Else branch.
            If UBound(ParVal) > 1 Then
                Title1 = ParVal(1)
            End If
            If UBound(ParVal) > 2 Then
                Title2 = ParVal(2)
            End If
            If UBound(ParVal) > 3 Then
                PrinterName = ParVal(3)

            End If
            If UBound(ParVal) > 5 Then
                PrintOrientation = ParVal(5)

            End If
            If UBound(ParVal) > 6 Then
                ' Val reads the leading number of the field, so "11.69" becomes 1169 and text with
                ' no leading number becomes 0.
                PageHeight = (Val(ParVal(6)) * 100)
            Else
                PageHeight = (1169)
            End If
            If UBound(ParVal) > 7 Then
                PageWidth = (Val(ParVal(7)) * 100)

            Else
                PageWidth = (800)
            End If
            If UBound(ParVal) > 8 Then
                LeftMargin = (Val(ParVal(8)) * 100)

            Else
                LeftMargin = (0)
            End If
            If UBound(ParVal) > 9 Then
                RightMargin = (Val(ParVal(9)) * 100)

            Else
                RightMargin = (0)
            End If
            If UBound(ParVal) > 10 Then
                TopMargin = (Val(ParVal(10)) * 100)

            Else
                TopMargin = (0)
            End If
            If UBound(ParVal) > 11 Then
                BottomMargin = (Val(ParVal(11)) * 100)

            Else
                BottomMargin = (0)
            End If

            If UBound(ParVal) > 12 Then
                ' Only the exact text "True" switches a flag on; "true" or "1" leave it off.
                If ParVal(12) = "True" Then
                    PrintGridLines = True
                Else
                    PrintGridLines = False
                End If
            Else

                PrintGridLines = False

            End If
            If UBound(ParVal) > 13 Then
                If ParVal(13) = "True" Then
                    PrintPageNo = True
                Else
                    PrintPageNo = False
                End If
            Else
                PrintPageNo = False
            End If
            If UBound(ParVal) > 14 Then
                If ParVal(14) = "True" Then
                    PrintOutLine = True
                Else
                    PrintOutLine = False
                End If
            Else
                PrintOutLine = False
            End If
            If UBound(ParVal) > 16 Then
                If ParVal(16) = "True" Then
                    ShrinktoFit = True
                Else
                    ShrinktoFit = False
                End If
            Else
                ShrinktoFit = False
            End If
            If UBound(ParVal) > 17 Then
                PageFrom = (Val(ParVal(17)))

            Else
                PageFrom = 1
            End If
            ' The page box starts at the first requested page.
            txtPageNo.Text = PageFrom
            If UBound(ParVal) > 18 Then
                If ParVal(18) = "END" Then
                    PageTo = 10000
                Else
                    PageTo = (Val(ParVal(18)))
                End If

            Else
                PageTo = 10000
            End If
            If UBound(ParVal) > 19 Then
                NoofCopies = (Val(ParVal(19)))

            Else
                NoofCopies = 1
            End If
            ' The size is captured before it is scaled, so the viewer and the paper keep the full
            ' page size while drawing uses the shrunk one.
            OriginalPageHeight = PageHeight
            OriginalPageWidth = PageWidth
            If ShrinktoFit = True Then
                ' Scaling happens only when the columns plus margins miss the page width by more
                ' than 10 units; a closer fit just turns ShrinktoFit off.
                If Math.Abs(TotalColWidth + RightMargin + LeftMargin - PageWidth) > 10 Then
                    ' Example: width 800, margins 0, columns 600 gives (800-600)*100/800 = 25, so
                    ' the width becomes 600 and the height 1169 - 292.25, about 877. Every margin
                    ' shrinks by the same 25 percent.
                    ShrinkPercentage = ((PageWidth - TotalColWidth - RightMargin - LeftMargin) * 100) / PageWidth
                    PageWidth = PageWidth - PageWidth * (ShrinkPercentage / 100)
                    PageHeight = PageHeight - PageHeight * (ShrinkPercentage / 100)
                    RightMargin = RightMargin - RightMargin * (ShrinkPercentage / 100)
                    LeftMargin = LeftMargin - LeftMargin * (ShrinkPercentage / 100)
                    TopMargin = TopMargin - TopMargin * (ShrinkPercentage / 100)
                    BottomMargin = BottomMargin - BottomMargin * (ShrinkPercentage / 100)
                Else
                    ShrinktoFit = False
                End If
            End If
            ' Landscape swaps both the working size and the original size; PrintImage later
            ' rotates the bitmap back by 90 degrees for the paper.
            If PrintOrientation = "Landscape" Then
                ptemp = PageWidth
                PageWidth = PageHeight
                PageHeight = ptemp

                ptemp = OriginalPageWidth
                OriginalPageWidth = OriginalPageHeight
                OriginalPageHeight = ptemp
            End If
            ' The viewer and scroll ranges depend on the final original size, so this runs last.
            ResizeControls()

        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : ApplyPrintAttributes" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try

    End Sub
    ''' <summary>
    ''' Sizes the Document control to the full, unshrunk page and enables each scroll bar only when
    ''' the page is larger than the DocumentScreen viewport.
    ''' </summary>
    Private Sub ResizeControls()
        Try
            HScrollBar1.Enabled = False
            VScrollBar1.Enabled = False
            Document.Height = OriginalPageHeight
            Document.Width = OriginalPageWidth
            If DocumentScreen.Width < OriginalPageWidth Then
                HScrollBar1.Enabled = True
                ' Example: page width 1169 in a 900-wide viewport gives a Maximum of 469. With a
                ' LargeChange of 100 the bar can reach 469 - 100 + 1 = 370.
                HScrollBar1.Maximum = OriginalPageWidth - DocumentScreen.Width + 200
                HScrollBar1.SmallChange = 100
                HScrollBar1.LargeChange = 100
            End If
            If DocumentScreen.Height < OriginalPageHeight Then
                VScrollBar1.Enabled = True
                VScrollBar1.Maximum = OriginalPageHeight - DocumentScreen.Height + 200
                VScrollBar1.SmallChange = 100
                VScrollBar1.LargeChange = 100
            End If
            If PrintingMode = Print_Mode.Printer Then
                ' In Printer mode the form is moved far off screen so the pages are rendered
                ' without being seen.
                Me.Top = -50000
            End If
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : ResizeControls" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub

    ''' <summary>
    ''' Must be set before ApplyPrintAttributes, which is the only code that reads the string.
    ''' </summary>
    Public WriteOnly Property PrintSettings() As String
        Set(ByVal Attributes As String)
            PrinterAttributes = Attributes

        End Set
    End Property
    ''' <summary>
    ''' The footer is drawn only once, two blank lines below the last row of the final page.
    ''' </summary>
    Public WriteOnly Property FooterText() As String
        Set(ByVal Desc As String)
            Pr_Footer = Desc

        End Set
    End Property
    ''' <summary>
    ''' Printed centred, two points larger, at the top of every page.
    ''' </summary>
    Public WriteOnly Property CompanyName() As String
        Set(ByVal Desc As String)
            Pr_CompanyName = Desc

        End Set
    End Property
    ''' <summary>
    ''' The address lines appear only on the first page, and only when they are not blank.
    ''' </summary>
    Public WriteOnly Property CompanyAdd1() As String
        Set(ByVal Desc As String)
            Pr_CompanyAdd1 = Desc

        End Set
    End Property
    Public WriteOnly Property CompanyAdd2() As String
        Set(ByVal Desc As String)
            Pr_CompanyAdd2 = Desc

        End Set
    End Property
    Public WriteOnly Property CompanyAdd3() As String
        Set(ByVal Desc As String)
            Pr_CompanyAdd3 = Desc

        End Set
    End Property
    Public WriteOnly Property CompanyAdd4() As String
        Set(ByVal Desc As String)
            Pr_CompanyAdd4 = Desc

        End Set
    End Property


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub LoadGrid(ByVal DGrid As DataGridView)
        Dim iCol As Integer

        ' Reset so that loading another grid does not add to the previous total;
        ' ApplyPrintAttributes needs this total, so LoadGrid must be called first.
        TotalColWidth = 0
        SourceGrid = DGrid
        If DGrid.ColumnHeadersVisible = True Then
            SourceGrid.ColumnHeadersVisible = True
        End If
        'calculate Column Width
        For iCol = 0 To SourceGrid.ColumnCount - 1
            TotalColWidth = TotalColWidth + SourceGrid.Columns(iCol).Width()
        Next

    End Sub

    ''' <summary>
    ''' Rendering is deferred to a timer so that the form is shown before the long drawing loop
    ''' starts.
    ''' </summary>
    Private Sub PrintPreview_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If fblnLoad = False Then
            Timer1.Enabled = True
            fblnLoad = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the viewport 45 units narrower and 100 shorter than the form, pins the scroll bars to
    ''' its right and bottom edges, and then recomputes the scroll ranges.
    ''' </summary>
    Private Sub PrintPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            Panel1.Width = Me.Width
            DocumentScreen.Width = Me.Width - 45
            DocumentScreen.Height = Me.Height - 100
            HScrollBar1.Top = DocumentScreen.Top + DocumentScreen.Height
            HScrollBar1.Width = Me.Width - 45
            VScrollBar1.Left = DocumentScreen.Left + DocumentScreen.Width
            VScrollBar1.Height = Me.Height - 100
            ResizeControls()
        Catch Expected As Exception

            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                   & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                   & "Procedure name : PrintPreview_Resize" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub

    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        Try
            ' Moves the page opposite to the scroll value with a 10-unit inset; for example, a
            ' value of 300 puts its top at -290.
            Document.Top = -VScrollBar1.Value + 10
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : VScrollBar1_Scroll" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        Try
            Document.Left = -HScrollBar1.Value + 10
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : HScrollBar1_Scroll" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub

    ''' <summary>
    ''' Draws every page from the first up to PageTo, because the page breaks depend on all the rows
    ''' before; pPageNoFrom and pPageNoTo only decide which pages are printed or kept.
    ''' </summary>
    Private Sub LoadPreview(ByVal pPageNoFrom As Integer, ByVal pPageNoTo As Integer)
        Try
            Dim pY As Single
            Dim pX As Single

            Dim g As Graphics
            Dim img As Bitmap
            Dim iRow As Integer
            Dim PageItem As Short
            Dim PenRectangle As New Pen(Color.Black, 2)
            Dim FontName As String
            Dim FontSize As Integer
            Me.Cursor = Cursors.WaitCursor
            PageItem = 1
            Dim FirstTime As Boolean = True

            FontName = SourceGrid.Font.Name
            ' Assigning the Single font size to an Integer rounds it, so a grid font of 8.25 is
            ' drawn at 8.
            FontSize = SourceGrid.Font.Size
            AdjustPosition = 0
            AdjustPosition = GetTextHeight("A", New Font(FontName, FontSize))

            ' Each pass draws one data row; when FirstTime is set, a new bitmap is started and the
            ' heading block is drawn first.
            For iRow = 0 To SourceGrid.Rows.Count - 1
                'Define the grid first row cooridnates one time only
                pX = LeftMargin
                If FirstTime = True Then
                    'New and empty bitmap of the right dimension
                    img = New Bitmap(PageWidth, PageHeight)

                    g = Graphics.FromImage(img)
                    pY = TopMargin
                    'Draw the outline of the page layout
                    g.Clear(Color.White)
                    If PrintOutLine = True Then
                        ' The outline spans the printable area; for example, width 800 with
                        ' margins of 50 gives a frame 700 wide.
                        g.DrawRectangle(PenRectangle, New Rectangle(0 + LeftMargin, pY, (PageWidth - RightMargin - LeftMargin), (PageHeight - BottomMargin - TopMargin)))
                        pY = pY + 2
                    End If
                    ' CentrePrint advances pY by the font height, so each following line lands
                    ' under the one before.
                    CentrePrint(g, Pr_CompanyName, FontName, FontSize + 2, pY) 'Heading 1
                    pY = pY + 2 'Gap after caption
                    ' PageItem is still 1 only while the first page is being built, so the address
                    ' lines appear there alone.
                    If PageItem = 1 Then
                        If Trim(Pr_CompanyAdd1) <> "" Then CentrePrint(g, Pr_CompanyAdd1, FontName, FontSize, pY)
                        If Trim(Pr_CompanyAdd2) <> "" Then CentrePrint(g, Pr_CompanyAdd2, FontName, FontSize, pY)
                        If Trim(Pr_CompanyAdd3) <> "" Then CentrePrint(g, Pr_CompanyAdd3, FontName, FontSize, pY)
                        If Trim(Pr_CompanyAdd4) <> "" Then CentrePrint(g, Pr_CompanyAdd4, FontName, FontSize, pY)
                        pY = pY + 2 'Gap after caption
                    End If

                    g.DrawLine(Pens.Black, 0 + LeftMargin, pY, PageWidth - RightMargin, pY)

                    pY = pY + 2
                    If Trim(Title1) <> "" Then LeftPrint(g, Title1, FontName, FontSize, pX, pY)
                    If Trim(Title2) <> "" Then LeftPrint(g, Title2, FontName, FontSize, pX, pY)

                    pY = pY + 2
                    ' The second rule is drawn only when at least one title line was printed.
                    If Trim(Title1) <> "" Or Trim(Title2) <> "" Then g.DrawLine(Pens.Black, 0 + LeftMargin, pY, PageWidth - RightMargin, pY)
                End If
                If FirstTime = True Then
                    ' Column headings are repeated on every page; PrintRow with row 0 and pHeading
                    ' True takes only that row's height and prints the header texts.
                    If SourceGrid.ColumnHeadersVisible = True Then 'print heading
                        pX = LeftMargin
                        PrintRow(g, 0, pX, pY, True)
                        g.DrawLine(Pens.Black, 0 + LeftMargin, pY, PageWidth - RightMargin, pY)
                    End If
                End If
                pX = LeftMargin
                ' PrintRow advances pY by the row height, and that advance drives the page break
                ' test below.
                PrintRow(g, iRow, pX, pY)

                FirstTime = False

                ' This check runs after a row is drawn, so the last row on a page may reach past
                ' the limit. The grid's last row ends no page here: its page is finished, with the
                ' footer, after the loop.
                If pY >= PageHeight - (BottomMargin + TopMargin) And iRow < SourceGrid.Rows.Count - 1 Then
                    PageItem = PageItem + 1
                    ' On passing PageTo the counter is stepped back and the loop stops, so the
                    ' last allowed page is finished after the loop like a normal final page, with
                    ' footer and number.
                    If PageItem > PageTo Then
                        PageItem = PageItem - 1
                        Exit For
                    End If
                    If PrintOutLine = False Then g.DrawLine(Pens.Black, 0 + LeftMargin, pY, PageWidth - RightMargin, pY)
                    If PrintPageNo = True Then
                        ' The Y argument is an expression, so VB passes a temporary copy and
                        ' RightPrint's line advance leaves pY unchanged.
                        RightPrint(g, "Page No : " & PageItem - 1 & "  ", FontName, FontSize - 1, pX, PageHeight - BottomMargin, False)

                    End If
                    ' The next row starts a new bitmap with its own heading block.
                    FirstTime = True
                    If PrintingMode = Print_Mode.Printer Then
                        ' The page just finished is PageItem - 1.
                        If pPageNoFrom <= PageItem - 1 And pPageNoTo >= PageItem - 1 Then
                            ' PrintImage takes its source from Document.Image, so the page must be
                            ' placed there first.
                            Document.Image = img
                            PrintImage()
                        End If
                    Else


                        ' The first stored page goes to index 1. In Preview mode every finished
                        ' page is stored here without the range check used in the printer branch.
                        If ImageList Is Nothing Then
                            ReDim Preserve ImageList(1)
                        Else
                            ReDim Preserve ImageList(UBound(ImageList) + 1)
                        End If

                        ImageList(UBound(ImageList)) = img

                    End If

                End If

            Next
            ' The last page gets its closing rule here, because the page break branch never runs
            ' for the final row.
            If PrintOutLine = False Then g.DrawLine(Pens.Black, 0 + LeftMargin, pY, PageWidth - RightMargin, pY)

            If Trim(Pr_Footer) <> "" Then
                ' Two empty lines push the footer down before it is drawn in bold at the left
                ' margin.
                LeftPrint(g, "", FontName, FontSize, LeftMargin, pY)
                LeftPrint(g, "", FontName, FontSize, LeftMargin, pY)
                LeftPrint(g, Pr_Footer, FontName, FontSize, LeftMargin, pY)
            End If
            If PrintPageNo = True Then
                ' PageItem now holds the number of the page still being drawn.
                RightPrint(g, "Page No : " & PageItem & "  ", FontName, FontSize - 1, pX, PageHeight - BottomMargin, False)

            End If
            Me.Cursor = Cursors.Default
            If PrintingMode = Print_Mode.Printer Then
                If pPageNoFrom <= PageItem And pPageNoTo >= PageItem Then
                    Document.Image = img
                    PrintImage()
                End If
                ' In Printer mode the form closes on its own once the last page has been sent.
                Me.Close()
            Else
                If pPageNoFrom <= PageItem And pPageNoTo >= PageItem Then
                    If ImageList Is Nothing Then
                        ReDim Preserve ImageList(1)
                    Else
                        ReDim Preserve ImageList(UBound(ImageList) + 1)
                    End If

                    ImageList(UBound(ImageList)) = img
                End If


            End If

            ' Shows the first stored page, matching the page box; if no page was kept, Document
            ' keeps its current image.
            If ImageList Is Nothing = False Then
                If UBound(ImageList) > 0 Then
                    Document.Image = ImageList(1)
                End If

            End If
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : LoadPreview" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub
    ''' <summary>
    ''' Sends the page currently shown in the preview to the printer.
    ''' </summary>
    Private Sub picPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPrint.Click
        PrintImage()
    End Sub
    Private Sub PrintImage()
        ' PaperSize takes hundredths of an inch, so the stored sizes, which are the settings times
        ' 100, are used as such.
        Dim PS As New PaperSize("My Custom Paper Size", OriginalPageWidth, OriginalPageHeight)
        Try
            Dim hDC As IntPtr
            Dim thisBitmap As Bitmap
            Dim gr As Graphics
            ' Drawing Document.Image into a bitmap the size of the Document control stretches a
            ' shrunk page back to the original page size.
            thisBitmap = New Bitmap(Document.Width, Document.Height)
            gr = Graphics.FromImage(thisBitmap)
            gr.DrawImage(Document.Image, 0, 0, Document.Width, Document.Height)

            'Create handle
            hDC = gr.GetHdc()
            BitBlt(hDC, 0, 0, Document.Width, Document.Height, Nothing, 0, 0, SRCCOPY)
            gr.ReleaseHdc(hDC)

            If PrintOrientation = "Landscape" Then
                ' Landscape pages were drawn wide; turning them 90 degrees matches the paper feed.
                thisBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
            End If
            m_PrintBitmap = thisBitmap

            'Define the Print document
            m_PrintDocument = New PrintDocument
            ' Zero margins put the bitmap at the very edge of the printable area, since the page
            ' layout already holds its own margins.
            m_PrintDocument.DefaultPageSettings.Margins.Top = 0
            m_PrintDocument.DefaultPageSettings.Margins.Left = 0
            m_PrintDocument.DefaultPageSettings.Margins.Bottom = 0
            m_PrintDocument.DefaultPageSettings.Margins.Right = 0
            m_PrintDocument.PrinterSettings.PrinterName = PrinterName
            m_PrintDocument.DefaultPageSettings.PaperSize = PS
            ' Print raises PrintPage before it returns, which is why the bitmap and graphics can
            ' be disposed straight afterwards.
            m_PrintDocument.Print()

            gr.Dispose()
            thisBitmap.Dispose()
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : picPrint_Click" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub

    ''' <summary>
    ''' Each print job holds one page: the prepared bitmap is drawn at the origin and no further
    ''' pages are requested.
    ''' </summary>
    Private Sub m_PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_PrintDocument.PrintPage
        Try
            'Printing function at class level


            e.Graphics.DrawImage(m_PrintBitmap, 0, 0)
            e.HasMorePages = False
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : m_PrintDocument_PrintPage" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub

    ''' <summary>
    ''' Draws one grid row (or the header texts) cell by cell from the left margin, advancing X by
    ''' each column width and Y by the row height; X and Y are ByRef so the caller follows the
    ''' position.
    ''' </summary>
    Private Sub PrintRow(ByRef pDrawImage As Graphics, ByVal pRow As Integer, ByRef pCurrentX As Single, ByRef pCurrentY As Single, Optional ByVal pHeading As Boolean = False)
        Try
            Dim pMatter As String
            Dim pWidth As Integer
            Dim pAdjust As Integer
            Dim pLayoutWidth As Single
            Dim pPosX As Single
            Dim pPosY As Single
            Dim pLayoutHeight As Single
            Dim pAlignment As DataGridViewContentAlignment
            Dim pRowHeight As Integer
            Dim pFontName As String
            Dim pFontSize As Integer
            Dim pStyle As FontStyle
            Dim i As Integer

            Dim MyFormat As New StringFormat(StringFormatFlags.NoWrap)

            pRowHeight = SourceGrid.Rows(pRow).Height
            'Define the coordinates
            'get the starting X coordinate
            pCurrentX = LeftMargin
            ' Selecting the row changes the selection in the source grid as a side effect of
            ' drawing.
            SourceGrid.Rows(pRow).Selected = True
            For i = 0 To SourceGrid.Columns.Count - 1
                ' Columns of width 10 or less are neither drawn nor counted in X, which collapses
                ' very narrow columns on paper.
                If SourceGrid.Columns(i).Width > 10 Then

                    If pHeading = True Then
                        pMatter = SourceGrid.Columns(i).HeaderText
                    Else
                        ' An empty database value prints as blank text.
                        pMatter = SourceGrid(i, pRow).Value & ""
                    End If

                    pWidth = SourceGrid.Columns(i).Width  'column width

                    pAlignment = SourceGrid.Columns(i).DefaultCellStyle.Alignment

                    ' Only the three Middle alignments are mapped; every other alignment prints
                    ' left-aligned.
                    If pAlignment = DataGridViewContentAlignment.MiddleLeft Then
                        MyFormat.Alignment = StringAlignment.Near
                    ElseIf pAlignment = DataGridViewContentAlignment.MiddleRight Then
                        MyFormat.Alignment = StringAlignment.Far
                    ElseIf pAlignment = DataGridViewContentAlignment.MiddleCenter Then
                        MyFormat.Alignment = StringAlignment.Center
                    Else
                        MyFormat.Alignment = StringAlignment.Near

                    End If
                    'define the printing area
                    pLayoutWidth = pWidth
                    pPosX = pCurrentX
                    pPosY = pCurrentY
                    ' A fixed layout height of 100 with NoWrap keeps each cell on one clipped line
                    ' inside its column width.
                    pLayoutHeight = 100
                    pFontName = SourceGrid.Font.Name
                    pFontSize = SourceGrid.Font.Size
                    If pHeading = True Then
                        pStyle = FontStyle.Bold
                    Else
                        pStyle = SourceGrid.Font.Style
                    End If
                    Dim pFont As New Font(pFontName, pFontSize, pStyle)

                    ' Centres the text in the row; for example, a row 22 high with a text height
                    ' of 13 moves the text down by 4.5.
                    pAdjust = pRowHeight - AdjustPosition
                    If pAdjust > 0 Then
                        pPosY = pPosY + (pAdjust / 2)
                    End If

                    pDrawImage.DrawString(pMatter, pFont, Brushes.Black, New RectangleF(pPosX, pPosY, pLayoutWidth, pLayoutHeight), MyFormat)
                    pFont.Dispose()
                    ' Grid column widths are used unchanged as drawing units on the page bitmap.
                    pCurrentX = pCurrentX + pWidth

                End If
            Next
            pCurrentY = pCurrentY + pRowHeight  'height of the row
            MyFormat.Dispose()
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                 & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                 & "Procedure name : PrintRow" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub
    Private Sub PrintRowTemp(ByRef pDrawImage As Graphics, ByVal pRow As Long, ByRef pCurrentX As Single, ByRef pCurrentY As Single)
        Try
            Dim pMatter As String
            Dim pWidth As Integer
            Dim pLayoutWidth As Single
            Dim pPosX As Single
            Dim pPosY As Single
            Dim pLayoutHeight As Single
            Dim pRowHeight As Integer
            Dim pFontName As String
            Dim pFontSize As Integer
            Dim pStyle As FontStyle
            Dim i As Integer
            Dim pAlignment As Short
            Dim MyFormat As New StringFormat(StringFormatFlags.NoWrap)
            MyFormat.Dispose()
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                 & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                 & "Procedure name : PrintRow" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub
    ''' <summary>
    ''' Draws bold text at the given point and moves Y down one font height unless KeepSameLine is
    ''' set.
    ''' </summary>
    Private Sub LeftPrint(ByRef pDrawImage As Graphics, ByVal PMatter As String,
                          ByVal pFontName As String, ByVal pFontSize As Integer, ByRef pCurrentX As Single, ByRef pCurrentY As Single,
                          Optional ByVal KeepSameLine As Boolean = False)
        Try
            Dim fnt As New Font(pFontName, pFontSize, FontStyle.Bold)

            pDrawImage.DrawString(PMatter, fnt, Brushes.Black, pCurrentX, pCurrentY)
            If KeepSameLine = False Then
                pCurrentY = pCurrentY + fnt.Height
            End If
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                  & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                  & "Procedure name : LeftPrint" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub
    ''' <summary>
    ''' Right-aligns text against the right margin; the X argument is ignored and the left edge is
    ''' computed from the measured text width.
    ''' </summary>
    Private Sub RightPrint(ByRef pDrawImage As Graphics, ByVal PMatter As String,
                           ByVal pFontName As String, ByVal pFontSize As Integer, ByRef pCurrentX As Single, ByRef pCurrentY As Single,
                           Optional ByVal KeepSameLine As Boolean = False)
        Try
            Dim pHLeft As Single
            Dim fnt As New Font(pFontName, pFontSize, FontStyle.Bold)
            Dim pLength As Integer
            pLength = GetTextWidth(PMatter, pFontName, pFontSize, GraphicsUnit.Point)
            ' Example: width 800, margins of 50, and text measuring 60 place the text at 640.
            pHLeft = PageWidth - LeftMargin - RightMargin - pLength
            pDrawImage.DrawString(PMatter, fnt, Brushes.Black, pHLeft, pCurrentY)
            If KeepSameLine = False Then
                pCurrentY = pCurrentY + fnt.Height
            End If
        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                 & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                 & "Procedure name : RightPrint" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub
    ''' <summary>
    ''' Centres bold text across the full page width, margins included, and always moves Y down one
    ''' font height.
    ''' </summary>
    Private Sub CentrePrint(ByRef pDrawImage As Graphics, ByVal PMatter As String, ByVal pFontName As String, ByVal pFontSize As Integer,
                            ByRef pCurrentY As Single)
        Dim pLength As Long
        Dim fnt As Font

        Dim hOffset As Single
        Try
            fnt = New Font(pFontName, pFontSize, FontStyle.Bold)
            pLength = pDrawImage.MeasureString(PMatter, fnt).Width
            ' Example: a page 800 wide and text 200 wide gives a left edge of 300.
            hOffset = (PageWidth - pLength) / 2

            pDrawImage.DrawString(PMatter, fnt, Brushes.Black, hOffset, pCurrentY)

            pCurrentY = pCurrentY + fnt.Height
        Catch ex As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                                & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                                & "Procedure name : CentrePrint" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try
    End Sub


    ''' <summary>
    ''' Measures text width in points on the default printer's measurement graphics, so the result
    ''' follows the installed printer; any error, such as no printer being available, shows a
    ''' message and returns 0.
    ''' </summary>
    Public Function GetTextWidth(ByVal s As String, ByVal pFontName As String, ByVal pFontSize As Integer, ByVal pStyle As System.Drawing.GraphicsUnit) As Integer
        Try
            Dim PrintDoc As New Drawing.Printing.PrintDocument
            'Get the print scale
            'Define the Font. The age old problem for the printer font has been solved here
            'Basically we use the MeasureString Graphics method to get the text dimensons
            Dim fnt As New Drawing.Font(pFontName, pFontSize, pStyle, GraphicsUnit.Point, 0)

            Dim graph As Graphics = PrintDoc.PrinterSettings.CreateMeasurementGraphics()
            graph.PageUnit = GraphicsUnit.Point
            GetTextWidth = graph.MeasureString(s, fnt).Width
            graph.Dispose()
            fnt.Dispose()

        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                               & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                               & "Procedure name : GetTextWidth" & vbCrLf & "Module name : PrintPreview", "DALRERIX Tools 1.0")
        End Try

    End Function

    ''' <summary>
    ''' The timer is switched off first so that the rendering runs exactly once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        StartPrinting()
    End Sub

    Private Sub StartPrinting()
        ' In Printer mode the window is minimised as well as moved off screen before drawing
        ' starts.
        If PrintingMode = Print_Mode.Printer Then Me.WindowState = FormWindowState.Minimized
        LoadPreview(PageFrom, PageTo)
    End Sub

    Private Sub picExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves all four page buttons and picks the action by the sender's control name;
    ''' the page box holds the shown page number, which is also its ImageList index.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles picNextPage.Click, picPreviousPage.Click, picLastPage.Click, picFirstPage.Click

        If ImageList Is Nothing Then Exit Sub
        If UBound(ImageList) <= 0 Then Exit Sub
        ' The previous page number is kept in the page box's Tag before it is changed.
        txtPageNo.Tag = txtPageNo.Text
        Select Case sender.name
            Case "picFirstPage"
                Document.Image = ImageList(1)
                txtPageNo.Text = 1
            Case "picLastPage"
                Document.Image = ImageList(UBound(ImageList))
                txtPageNo.Text = UBound(ImageList)
            Case "picNextPage"
                txtPageNo.Text = Val(txtPageNo.Text) + 1
                ' Moving past the last page puts the number back, so with 3 pages, Next on page 3
                ' stays on 3.
                If Val(txtPageNo.Text) <= UBound(ImageList) Then
                    Document.Image = ImageList(Val(txtPageNo.Text))
                Else
                    txtPageNo.Text = Val(txtPageNo.Text) - 1
                End If
            Case "picPreviousPage"
                txtPageNo.Text = Val(txtPageNo.Text) - 1
                ' Moving before page 1 resets the box to 1 and leaves the shown image unchanged.
                If Val(txtPageNo.Text) <= 0 Then
                    txtPageNo.Text = 1
                Else
                    Document.Image = ImageList(Val(txtPageNo.Text))
                End If
        End Select

    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops the bitmap references so the page images can be released once the form closes.
    ''' </summary>
    Private Sub PrintPreview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_PrintBitmap = Nothing
        ImageList = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same printer measurement graphics in points as GetTextWidth, and returns 0 if the
    ''' measurement fails.
    ''' </summary>
    Private Function GetTextHeight(ByVal ptext As String, ByVal pFont As Font) As Integer
        Try
            Dim PrintDoc As New Drawing.Printing.PrintDocument
            'Get the print scale
            'Basically we use the MeasureString Graphics method to get the text dimensons
            Dim graph As Graphics = PrintDoc.PrinterSettings.CreateMeasurementGraphics()
            graph.PageUnit = GraphicsUnit.Point
            GetTextHeight = graph.MeasureString(ptext, pFont).Height
            graph.Dispose()

        Catch Expected As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf _
                               & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf _
                               & "Procedure name : GetTextWidth" & vbCrLf & "Module name : Button", "DALRERIX Tools 1.0")
        End Try
    End Function
End Class
