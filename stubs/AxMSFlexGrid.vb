' Stand-in for AxMSFlexGridLib.AxMSFlexGrid, the Windows Forms wrapper of the MSFlexGrid ActiveX
' control, which needs COM. A plain Windows Forms control that keeps its cells and draws them;
' widths and positions are in twips, as MSFlexGrid's are.
Imports System.ComponentModel

Namespace AxMSFlexGridLib

    Public Class DMSFlexGridEvents_KeyDownEvent
        Public keyCode As Short
        Public shift As Short

        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class

    Public Delegate Sub DMSFlexGridEvents_KeyDownEventHandler(ByVal sender As Object, ByVal e As DMSFlexGridEvents_KeyDownEvent)

    Public Class AxMSFlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private Const TwipsPerPixel As Integer = 15
        Private Const DefaultColWidth As Integer = 960
        Private Const RowHeight As Integer = 240

        Private mText As New List(Of List(Of String))
        Private mBold As New List(Of List(Of Boolean))
        Private mWidths As New List(Of Integer)
        Private mAlign As New List(Of Integer)
        Private mRow, mCol As Integer

        Public Event ClickEvent As EventHandler
        Public Event KeyDownEvent As DMSFlexGridEvents_KeyDownEventHandler

        Public Sub New()
            SetStyle(ControlStyles.Selectable, True)
            SetSize(2, 2)
        End Sub

        Private Sub SetSize(ByVal pRows As Integer, ByVal pCols As Integer)
            While mText.Count > pRows : mText.RemoveAt(mText.Count - 1) : mBold.RemoveAt(mBold.Count - 1) : End While
            While mText.Count < pRows : mText.Add(New List(Of String)) : mBold.Add(New List(Of Boolean)) : End While
            While mWidths.Count > pCols : mWidths.RemoveAt(mWidths.Count - 1) : mAlign.RemoveAt(mAlign.Count - 1) : End While
            While mWidths.Count < pCols : mWidths.Add(DefaultColWidth) : mAlign.Add(0) : End While
            For r As Integer = 0 To pRows - 1
                While mText(r).Count > pCols : mText(r).RemoveAt(mText(r).Count - 1) : mBold(r).RemoveAt(mBold(r).Count - 1) : End While
                While mText(r).Count < pCols : mText(r).Add("") : mBold(r).Add(False) : End While
            Next
            mRow = Math.Min(mRow, Math.Max(pRows - 1, 0))
            mCol = Math.Min(mCol, Math.Max(pCols - 1, 0))
            Invalidate()
        End Sub

        Public Property Rows() As Integer
            Get
                Return mText.Count
            End Get
            Set(ByVal Value As Integer)
                SetSize(Value, Cols)
            End Set
        End Property

        Public Property Cols() As Integer
            Get
                Return mWidths.Count
            End Get
            Set(ByVal Value As Integer)
                SetSize(Rows, Value)
            End Set
        End Property

        Public Property Row() As Integer
            Get
                Return mRow
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value >= Rows Then Throw New ArgumentOutOfRangeException("Row")
                mRow = Value
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return mCol
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value >= Cols Then Throw New ArgumentOutOfRangeException("Col")
                mCol = Value
            End Set
        End Property

        ''' <summary>
        ''' ColWidth(-1), which sets every column in MSFlexGrid, throws here because the index goes
        ''' straight to the list.
        ''' </summary>
        Public Property ColWidth(ByVal index As Integer) As Integer
            Get
                Return mWidths(index)
            End Get
            Set(ByVal Value As Integer)
                mWidths(index) = Value
                Invalidate()
            End Set
        End Property

        Public Property ColAlignment(ByVal index As Integer) As Short
            Get
                Return mAlign(index)
            End Get
            Set(ByVal Value As Short)
                mAlign(index) = Value
                Invalidate()
            End Set
        End Property

        Public Property TextMatrix(ByVal pRow As Integer, ByVal pCol As Integer) As String
            Get
                Return mText(pRow)(pCol)
            End Get
            Set(ByVal Value As String)
                mText(pRow)(pCol) = Value
                Invalidate()
            End Set
        End Property

        Public Property CellFontBold() As Boolean
            Get
                Return mBold(mRow)(mCol)
            End Get
            Set(ByVal Value As Boolean)
                mBold(mRow)(mCol) = Value
                Invalidate()
            End Set
        End Property

        ' Left of the current cell, in twips from the grid's edge.
        Public ReadOnly Property CellLeft() As Integer
            Get
                Dim x As Integer = 0
                For c As Integer = 0 To mCol - 1
                    x += mWidths(c)
                Next
                Return x
            End Get
        End Property

        ''' <summary>
        ''' Every row counts as a fixed 240 twips and nothing scrolls. MSFlexGrid instead uses each
        ''' row's own height and the scroll position.
        ''' </summary>
        Public ReadOnly Property CellTop() As Integer
            Get
                Return mRow * RowHeight
            End Get
        End Property

        Public ReadOnly Property CellHeight() As Integer
            Get
                Return RowHeight
            End Get
        End Property

        Public Property OcxState() As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' Painting ignores ColAlignment, which is stored but never read, and draws every row alike
        ''' with no scroll bars. MSFlexGrid aligns the text and shades its fixed rows and columns.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.Clear(Color.White)
            Dim h As Integer = RowHeight \ TwipsPerPixel
            Using boldFont As New Font(Font, FontStyle.Bold)
                For r As Integer = 0 To Rows - 1
                    Dim x As Integer = 0
                    For c As Integer = 0 To Cols - 1
                        Dim w As Integer = mWidths(c) \ TwipsPerPixel
                        If w > 0 Then
                            Dim cell As New Rectangle(x, r * h, w, h)
                            e.Graphics.DrawRectangle(Pens.Gray, cell)
                            TextRenderer.DrawText(e.Graphics, mText(r)(c), If(mBold(r)(c), boldFont, Font), cell, Color.Black, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
                        End If
                        x += w
                    Next
                Next
            End Using
        End Sub

        ' A click selects the cell under the pointer, then raises ClickEvent.
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim r As Integer = e.Y \ (RowHeight \ TwipsPerPixel)
            If r < Rows Then mRow = r
            Dim x As Integer = 0
            For c As Integer = 0 To Cols - 1
                x += mWidths(c) \ TwipsPerPixel
                If e.X < x Then mCol = c : Exit For
            Next
            RaiseEvent ClickEvent(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            RaiseEvent KeyDownEvent(Me, New DMSFlexGridEvents_KeyDownEvent(CShort(e.KeyCode), CShort(e.Modifiers >> 16)))
        End Sub
    End Class
End Namespace
