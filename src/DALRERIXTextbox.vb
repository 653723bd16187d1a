' Filters and reshapes what the user types according to InputType, and rewrites numbers, dates and
' Yes/No text when focus moves on. KeyDown stores the current text in pLastText and, on Enter,
' runs ValidateInput before sending Tab. KeyPress drops or rewrites single characters, and KeyUp
' uses pLastText to flip Yes/No values. Leave restores the background colour and tidies the text,
' and Validated then runs ValidateInput again, which sends dates through SetDate with FromDate,
' ToDate and DateMode. fblnCursorEnter is set by Enter and cleared by KeyPress, so the first
' Backspace after the control gains focus can be suppressed.
Option Strict Off
Option Explicit On

''' <summary>
''' A text entry control whose behaviour is driven entirely by the properties below and its own key
''' and focus event handlers.
''' </summary>
Public Class DALRERIXTextbox

    ''' <summary>
    ''' Selects the branch taken in KeyPress, ValidateInput, KeyUp and Leave. Normal_Text is never
    ''' filtered, First_Capital and Proper_Case act only in KeyPress, Date_Only acts only in
    ''' ValidateInput, and YesNo_Text acts only in KeyUp and Leave.
    ''' </summary>
    Enum Input_Type
        Normal_Text
        First_Capital
        Proper_Case
        Number_Only
        Positive_Number
        Date_Only
        YesNo_Text
    End Enum

    ''' <summary>
    ''' Chooses the date that replaces empty input in SetDate: today, FromDate or ToDate. SetDate
    ''' only reaches that choice when DateValidation is True.
    ''' </summary>
    Enum Date_Mode
        Current_Date
        From_Date
        End_Date
    End Enum


    Private GlobalReadOnly As Boolean = False

    ''' <summary>
    ''' BackColor is set to this in the constructor and restored to it on every Leave, undoing
    ''' FocusColor.
    ''' </summary>
    Private GlobalBackColor As Color = Color.White

    <System.ComponentModel.DefaultValueAttribute(""), _
    System.ComponentModel.Description("Get or Set ID value to store internal process")> _
    Public Property ID() As String
        Get
            ID = pID
        End Get
        Set(ByVal Value As String)
            pID = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute(""), _
    System.ComponentModel.Description("Get or Set Field name for data finding")> _
    Public Property Field() As String
        Get
            Field = pField
        End Get
        Set(ByVal Value As String)
            pField = Value
        End Set
    End Property

    Public Property YesText() As String
        Get
            YesText = pYesText
        End Get
        Set(ByVal Value As String)
            pYesText = Value
        End Set
    End Property

    Public Property NoText() As String
        Get
            NoText = pNoText
        End Get
        Set(ByVal Value As String)
            pNoText = Value
        End Set
    End Property

    Public Property InputType() As Input_Type
        Get
            InputType = pInputType
        End Get
        Set(ByVal Value As Input_Type)
            pInputType = Value
        End Set
    End Property

    Public Property NumberFormat() As String
        Get
            NumberFormat = pNumberFormat
        End Get
        Set(ByVal Value As String)
            pNumberFormat = Value
        End Set
    End Property

    Public Property DateFormat() As String
        Get
            DateFormat = pDateFormat
        End Get
        Set(ByVal Value As String)
            pDateFormat = Value
        End Set
    End Property

    Public Property AllowEnterKey() As Boolean
        Get
            AllowEnterKey = pAllowEnterKey
        End Get
        Set(ByVal Value As Boolean)
            pAllowEnterKey = Value
        End Set
    End Property

    Public Property AllowBackKey() As Boolean
        Get
            AllowBackKey = pAllowBackKey
        End Get
        Set(ByVal Value As Boolean)
            pAllowBackKey = Value
        End Set
    End Property

    Public Property FocusColor() As Color
        Get
            FocusColor = pFocusColor
        End Get
        Set(ByVal Value As Color)
            pFocusColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for SetDate's clamp. Its year is also given to any month from April to December.
    ''' </summary>
    Public Property FromDate() As Date
        Get
            FromDate = pFromDate
        End Get
        Set(ByVal Value As Date)
            pFromDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for SetDate's clamp. Its year is also given to months January to March.
    ''' </summary>
    Public Property ToDate() As Date
        Get
            ToDate = pToDate
        End Get
        Set(ByVal Value As Date)
            pToDate = Value
        End Set
    End Property

    ''' <summary>
    ''' When False, SetDate keeps a typed or current year and does no range check. When True, it
    ''' applies the financial-year rule and clamps to FromDate and ToDate.
    ''' </summary>
    Public Property DateValidation() As Boolean
        Get
            DateValidation = pDateValidation
        End Get
        Set(ByVal Value As Boolean)
            pDateValidation = Value
        End Set
    End Property

    Public Property OnFocusSelectAll() As Boolean
        Get
            OnFocusSelectAll = pOnFocusSelectAll
        End Get
        Set(ByVal Value As Boolean)
            pOnFocusSelectAll = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only when empty date input has to be filled in.
    ''' </summary>
    Public Property DateMode() As Date_Mode
        Get
            DateMode = pDateMode
        End Get
        Set(ByVal Value As Date_Mode)
            pDateMode = Value
        End Set
    End Property

    Dim pID As String = ""
    Dim pField As String = ""
    Dim pYesText As String = "Yes"
    Dim pNoText As String = "No"
    Dim pInputType As Input_Type = Input_Type.Normal_Text
    Dim pNumberFormat As String = ""
    ''' <summary>
    ''' Used only by SetDateSetDateFormat. SetDate always builds its result as day/month/year with
    ''' slashes.
    ''' </summary>
    Dim pDateFormat As String = "dd/MM/yyyy"
    Dim pAllowEnterKey As Boolean = True
    Dim pAllowBackKey As Boolean = True
    Dim pFocusColor As Color = Color.Azure
    ''' <summary>
    ''' Today is read when the instance is created, so both bounds start as that day until they are
    ''' set.
    ''' </summary>
    Dim pFromDate As Date = Today
    Dim pToDate As Date = Today
    ''' <summary>
    ''' Field initialisers run in order, and the DateValidation getter reads this same field while
    ''' it still holds its default, so validation starts off as False.
    ''' </summary>
    Dim pDateValidation As Boolean = DateValidation
    Dim pDateMode As Date_Mode = Date_Mode.Current_Date
    Dim pOnFocusSelectAll As Boolean = True

    ''' <summary>
    ''' Written in KeyDown and at the end of KeyUp; KeyUp compares against it to decide which way to
    ''' flip.
    ''' </summary>
    Dim pLastText As String
    ''' <summary>
    ''' True from gaining focus until the first KeyPress clears it.
    ''' </summary>
    Private fblnCursorEnter As Boolean
    ''' <summary>
    ''' Supplies ValX, which the number branches use to turn the text into a value before Format or
    ''' Math.Abs.
    ''' </summary>
    Dim fun As New Functions

    ''' <summary>
    ''' Each property assignment here writes a backing field back onto itself, so nothing changes
    ''' except BackColor, which takes the same white that Leave restores.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Initialize default properties
        YesText = pYesText
        NoText = pNoText
        DateMode = pDateMode
        FromDate = pFromDate
        ToDate = pToDate
        NumberFormat = pNumberFormat
        DateFormat = pDateFormat
        Me.BackColor = GlobalBackColor
        FocusColor = pFocusColor
        DateValidation = pDateValidation
        OnFocusSelectAll = pOnFocusSelectAll

        ' Trims only the default. A format set later through NumberFormat is kept as given, and
        ' ValidateInput and Leave trim it again before testing for empty.
        pNumberFormat = Trim(pNumberFormat)
    End Sub

    ''' <summary>
    ''' Marks the first keystroke after entry for the Backspace rule and swaps in the focus colour.
    ''' The caret is reset before SelectAll runs, so when OnFocusSelectAll is False the caret still
    ''' starts at the beginning.
    ''' </summary>
    Private Sub DALRERIXTextbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        fblnCursorEnter = True
        Me.SelectionStart = 0
        Me.BackColor = pFocusColor
        If pOnFocusSelectAll Then Me.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter reformats the text first and then moves on by sending Tab. ValidateInput always
    ''' returns True, so the move depends only on AllowEnterKey.
    ''' </summary>
    Private Sub DALRERIXTextbox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The Yes/No flip on key release works from the text shown before the key.
        pLastText = Me.Text
        If e.KeyCode = Keys.Enter Then
            If ValidateInput() Then
                If pAllowEnterKey Then
                    SendKeys.Send("{Tab}")
                End If
            End If
        End If
    End Sub

    Private Sub DALRERIXTextbox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Back is 8, the same code as the Backspace character. At the start of the text, the
        ' first Backspace after entry is swallowed. With AllowBackKey, Shift+Tab moves focus back
        ' and the handler exits, leaving fblnCursorEnter unchanged.
        If Asc(e.KeyChar) = Keys.Back Then
            If fblnCursorEnter And Me.SelectionStart = 0 Then
                e.Handled = True
            End If
            If pAllowBackKey And Me.SelectionStart = 0 Then
                SendKeys.Send("+{Tab}")
                Exit Sub
            End If
        End If

        If pInputType <> Input_Type.Normal_Text Then
            If pInputType = Input_Type.Number_Only Then
                ' Only digits 48 to 57, Backspace, minus (45) and period (46) get through. Their
                ' position and count are not checked, so "1-2.3." can be typed and is left for
                ' ValidateInput to convert.
                If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Or Asc(e.KeyChar) = Keys.Back Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Then e.Handled = False Else e.Handled = True
            ElseIf pInputType = Input_Type.Positive_Number Then
                ' Same as Number_Only but without the minus sign; ValidateInput still applies
                ' Math.Abs.
                If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Or Asc(e.KeyChar) = Keys.Back Or Asc(e.KeyChar) = 46 Then e.Handled = False Else e.Handled = True
            ElseIf pInputType = Input_Type.First_Capital Then
                ' Only the first character is raised. A lowercase a to z keystroke (97 to 122) is
                ' discarded, and the uppercase letter, 32 codes lower, is sent instead. It arrives
                ' as a new KeyPress and passes this test unchanged.
                If Me.SelectionStart = 0 Then
                    If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
                        e.Handled = True
                        SendKeys.Send(Chr(Asc(e.KeyChar) - 32))
                    Else
                        e.Handled = False
                    End If
                Else
                    e.Handled = False
                End If
            ElseIf pInputType = Input_Type.Proper_Case Then
                ' Capitalises the first character and any letter typed straight after a space.
                If Me.SelectionStart = 0 Then
                    If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
                        e.Handled = True
                        SendKeys.Send(Chr(Asc(e.KeyChar) - 32))
                    Else
                        e.Handled = False
                    End If
                ElseIf Me.SelectionStart > 1 Then
                    ' Mid$ is 1-based, so position SelectionStart is the character just left of
                    ' the caret. For "john " with the caret at 5 it reads the space, and a typed
                    ' "d" becomes "D". Because the condition is > 1, a letter typed at position 1
                    ' is never checked.
                    If Asc(Mid$(Text, Me.SelectionStart, 1)) = 32 Then
                        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
                            e.Handled = True
                            SendKeys.Send(Chr(Asc(e.KeyChar) - 32))
                        Else
                            e.Handled = False
                        End If
                    End If
                End If
            End If
        End If

        ' Any key that reaches here ends the first-keystroke window for the Backspace rule.
        fblnCursorEnter = False
    End Sub

    Private Function ValidateInput() As Boolean
        Dim mBlnValid As Boolean

        mBlnValid = True

        ' Number types replace the text with the ValX value, formatted with NumberFormat when one
        ' is set. Option Strict Off lets the numeric result be assigned to Text directly.
        If pInputType = Input_Type.Number_Only Then
            If Trim(pNumberFormat) = "" Then
                Me.Text = fun.ValX(Me.Text)
            Else
                Me.Text = Format(fun.ValX(Me.Text), pNumberFormat)
            End If
        ElseIf pInputType = Input_Type.Positive_Number Then
            If Trim(pNumberFormat) = "" Then
                Me.Text = Math.Abs(fun.ValX(Me.Text))
            Else
                Me.Text = Format(Math.Abs(fun.ValX(Me.Text)), pNumberFormat)
            End If
        ElseIf pInputType = Input_Type.Date_Only Then
            ' Dates are parsed and corrected against FromDate and ToDate. Other input types leave
            ' the text as it is.
            Me.Text = SetDate(Me.Text, pFromDate, pToDate, pDateMode)
        End If

        ValidateInput = mBlnValid
    End Function

    ''' <summary>
    ''' Parses the same way as SetDate, but empty input is first replaced by today, FromDate or
    ''' ToDate, a bad month becomes April, and the year always comes from the financial year. The
    ''' date is returned in DateFormat, or empty when it falls outside BeginDate to EndDate.
    ''' </summary>
    Function SetDateSetDateFormat(ByVal pdtDate As String, ByVal BeginDate As Date, ByVal EndDate As Date, ByVal pDateModeCondition As Date_Mode) As String

        ' Any runtime error just moves on to the next statement, so a failed conversion leaves its
        ' variable unchanged and parsing carries on.
        On Error Resume Next

        Dim dtDate As Date
        Dim mDest As Integer = 0
        Dim mPos As Integer
        Dim cnt As Integer
        Dim StrTemp As String
        Dim mDay As String
        Dim mMonth As String
        Dim mYear As String

        ' Empty input becomes a dd/MM/yyyy string first, so it passes through the same parsing as
        ' typed text.
        If Trim(pdtDate) = "" Then
            If pDateValidation Then
                If pDateModeCondition = Date_Mode.Current_Date Then
                    pdtDate = Format(Now, "dd/MM/yyyy")
                ElseIf pDateModeCondition = Date_Mode.From_Date Then
                    pdtDate = Format(pFromDate, "dd/MM/yyyy")
                ElseIf pDateModeCondition = Date_Mode.End_Date Then
                    pdtDate = Format(pToDate, "dd/MM/yyyy")
                End If
            Else
                pdtDate = Format(Now, "dd/MM/yyyy")
            End If
        End If

        ' Strips one leading and one trailing non-digit, such as a stray separator, before the
        ' separators are looked for.
        If Not IsNumeric(Mid$(pdtDate, 1, 1)) Then
            pdtDate = Microsoft.VisualBasic.Right(pdtDate, Len(pdtDate) - 1)
        End If
        If Not IsNumeric(Microsoft.VisualBasic.Right(pdtDate, 1)) Then
            pdtDate = Microsoft.VisualBasic.Left(pdtDate, Len(pdtDate) - 1)
        End If

        mDay = ""
        mMonth = ""
        ' For "5/11/2024", the first "/" at 2 gives day "5" and mPos 3. The second "/" at 5 takes
        ' 4 characters from 3, "11/2", and Left trims that to "11". The result is "0511", and the
        ' year part is dropped at this stage.
        If Not IsNumeric(pdtDate) Then
            For cnt = 1 To Len(pdtDate)
                If Not IsNumeric(Mid$(pdtDate, cnt, 1)) Then
                    If mDest = 0 Then
                        mDay = Mid$(pdtDate, 1, cnt - 1)
                        mDest = 1
                        mPos = cnt + 1
                    ElseIf mDest = 1 Then
                        mMonth = Mid$(pdtDate, mPos, cnt - 1)
                        mDest = 2
                    End If
                End If
            Next
            ' With only one separator, as in "5/11", the loop has left cnt one past the end, so
            ' the rest of the text, "11", becomes the month.
            If mMonth = "" Then
                If Len(pdtDate) > 2 Then
                    mMonth = Mid$(pdtDate, mPos, cnt - 1)
                End If
            Else
                mMonth = Microsoft.VisualBasic.Left(mMonth, 2)
            End If
            pdtDate = Microsoft.VisualBasic.Right("00" & mDay, 2) & Microsoft.VisualBasic.Right("00" & mMonth, 2)
            mDay = ""
            mMonth = ""
        End If
        ' Pads a single leading digit, so "5" becomes "05" and is read as a day.
        If Not IsNumeric(Mid$(pdtDate, 2, 1)) Then
            pdtDate = "0" & pdtDate
        End If
        For cnt = 1 To Len(pdtDate)
            If IsNumeric(Mid(pdtDate, cnt, 1)) Then
                StrTemp = StrTemp & Mid(pdtDate, cnt, 1)
            End If
        Next

        ' The digit count decides the split: up to 2 digits is a day only, 3 is a day plus a
        ' one-digit month, 4 is day and month, and 5 or more adds year digits.
        If Len(StrTemp) <= 2 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp & "0000", 2)
            mMonth = "0"
            mYear = "0"
        ElseIf Len(StrTemp) = 3 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp, 2)
            mMonth = "0" & Mid$(StrTemp, 3, 1)
            mYear = "0"
        ElseIf Len(StrTemp) = 4 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp, 2)
            mMonth = Mid$(StrTemp, 3, 2)
            mYear = "0"
        ElseIf Len(StrTemp) >= 5 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp, 2)
            mMonth = Mid$(StrTemp, 3, 2)
            mYear = Mid$(StrTemp, 5, Len(StrTemp))
        End If

        If Val(mDay) = 0 Then mDay = "01"
        ' Month 0 or above 12 becomes 04. With BeginDate in 2023 and EndDate in 2024, month 04 to
        ' 12 gets 2023 and 01 to 03 gets 2024.
        If Val(mMonth) = 0 Or Val(mMonth) > 12 Then mMonth = "04"
        If Val(mMonth) >= 4 And Val(mMonth) <= 12 Then
            mYear = Format(BeginDate, "yyyy")
        Else
            mYear = Format(EndDate, "yyyy")
        End If

        StrTemp = Trim(mDay & "-" & mMonth & "-" & mYear)

        ' Comparing the string with a Date converts it under Option Strict Off. A date outside the
        ' range leaves the function with no value assigned.
        If Not IsDate(StrTemp) Or StrTemp < BeginDate Then
            Exit Function
        End If

        If Not IsDate(StrTemp) Or StrTemp > EndDate Then
            Exit Function
        End If

        ' Builds the date from the numeric parts so that DateFormat can be applied to a real Date
        ' rather than to the string.
        dtDate = New Date(Val(mYear), Val(mMonth), Val(mDay))
        SetDateSetDateFormat = Format(dtDate, pDateFormat)

    End Function

    ''' <summary>
    ''' Turns partial date input such as "5", "5/11" or "12/11/2024" into a day/month/year string.
    ''' It fills in the missing parts, then either keeps a loose year or clamps to
    ''' BeginDate..EndDate, depending on DateValidation.
    ''' </summary>
    Function SetDate(ByVal pdtDate As String, ByVal BeginDate As Date, ByVal EndDate As Date, ByVal pDateModeCondition As Date_Mode) As String

        On Error Resume Next

        Dim dtDate As Date
        Dim mDest As Integer = 0
        Dim mPos As Integer
        Dim cnt As Integer
        ' Keeps the raw text, because the parsing below drops the year and rewrites pdtDate. The
        ' typed year and the empty-input test both read this copy.
        Dim mInput As String = pdtDate
        Dim StrTemp As String
        Dim mDay As String
        Dim mMonth As String
        Dim mYear As String

        If Not IsNumeric(Mid$(pdtDate, 1, 1)) Then
            pdtDate = Microsoft.VisualBasic.Right(pdtDate, Len(pdtDate) - 1)
        End If
        If Not IsNumeric(Microsoft.VisualBasic.Right(pdtDate, 1)) Then
            pdtDate = Microsoft.VisualBasic.Left(pdtDate, Len(pdtDate) - 1)
        End If

        mDay = ""
        mMonth = ""
        ' Same separator split as in SetDateSetDateFormat. For "5/1/2024", the month slice "1/2"
        ' is trimmed to "1/", pdtDate becomes "051/", and its digits "051" give day 05 and month
        ' 01.
        If Not IsNumeric(pdtDate) Then
            For cnt = 1 To Len(pdtDate)
                If Not IsNumeric(Mid$(pdtDate, cnt, 1)) Then
                    If mDest = 0 Then
                        mDay = Mid$(pdtDate, 1, cnt - 1)
                        mDest = 1
                        mPos = cnt + 1
                    ElseIf mDest = 1 Then
                        mMonth = Mid$(pdtDate, mPos, cnt - 1)
                        mDest = 2
                    End If
                End If
            Next
            If mMonth = "" Then
                If Len(pdtDate) > 2 Then
                    mMonth = Mid$(pdtDate, mPos, cnt - 1)
                End If
            Else
                mMonth = Microsoft.VisualBasic.Left(mMonth, 2)
            End If
            pdtDate = Microsoft.VisualBasic.Right("00" & mDay, 2) & Microsoft.VisualBasic.Right("00" & mMonth, 2)
            mDay = ""
            mMonth = ""
        End If
        If Not IsNumeric(Mid$(pdtDate, 2, 1)) Then
            pdtDate = "0" & pdtDate
        End If
        For cnt = 1 To Len(pdtDate)
            If IsNumeric(Mid(pdtDate, cnt, 1)) Then
                StrTemp = StrTemp & Mid(pdtDate, cnt, 1)
            End If
        Next

        ' Year digits picked up here are later replaced by whichever year branch runs below.
        If Len(StrTemp) <= 2 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp & "0000", 2)
            mMonth = "0"
            mYear = "0"
        ElseIf Len(StrTemp) = 3 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp, 2)
            mMonth = "0" & Mid$(StrTemp, 3, 1)
            mYear = "0"
        ElseIf Len(StrTemp) = 4 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp, 2)
            mMonth = Mid$(StrTemp, 3, 2)
            mYear = "0"
        ElseIf Len(StrTemp) >= 5 Then
            mDay = Microsoft.VisualBasic.Left(StrTemp, 2)
            mMonth = Mid$(StrTemp, 3, 2)
            mYear = Mid$(StrTemp, 5, Len(StrTemp))
        End If

        ' Unlike SetDateSetDateFormat, an invalid month takes the current month, so "15/13" in
        ' June becomes 15/06.
        If Val(mDay) = 0 Then mDay = "01"
        If Val(mMonth) = 0 Or Val(mMonth) > 12 Then
            mMonth = Format(Today.Date, "MM")
        End If

        ' A typed year is used only when DateValidation is off and at least 8 characters were
        ' typed. The last four characters are the year, so "12/11/2024" gives 2024; when they are
        ' not four digits, the last two are a two-digit year, so "12/11/24" gives 2024 as well.
        If Len(mInput) >= 8 Then
            If Not pDateValidation Then
                mYear = Microsoft.VisualBasic.Right(mInput, 4)
                If Not mYear Like "####" Then mYear = Year(DateSerial(Val(Microsoft.VisualBasic.Right(mInput, 2)), 1, 1))
                ' When the year comes out as 0, this branch is skipped and the current-year branch
                ' below runs instead.
                If Val(mYear) = 0 Then
                Else
                    SetDate = Trim(mDay & "/" & mMonth & "/" & mYear)
                    dtDate = CDate("01/" & mMonth & "/" & mYear)
                    ' A day beyond the month's length is reset to 01, so "31/02/2024" becomes
                    ' "01/02/2024". The first two characters are always the two-digit day built
                    ' above.
                    If Date.DaysInMonth(dtDate.Year, dtDate.Month) < Val(Microsoft.VisualBasic.Left(SetDate, 2)) Then
                        mDay = "01"
                        SetDate = mDay & Microsoft.VisualBasic.Right(SetDate, Len(SetDate) - 2)
                    End If
                    Exit Function
                End If
            End If
        Else
        End If

        ' Year(Today) is never 0, so with DateValidation off the function always returns here or
        ' in the branch above. The clamp and DateMode code below run only when DateValidation is
        ' True.
        If Not pDateValidation Then
            mYear = Year(Today.Date)
            If Val(mYear) = 0 Then
            Else
                SetDate = Trim(mDay & "/" & mMonth & "/" & mYear)
                dtDate = CDate("01/" & mMonth & "/" & mYear)
                If Date.DaysInMonth(dtDate.Year, dtDate.Month) < Val(Microsoft.VisualBasic.Left(SetDate, 2)) Then
                    mDay = "01"
                    SetDate = mDay & Microsoft.VisualBasic.Right(SetDate, Len(SetDate) - 2)
                End If
                Exit Function
            End If
        End If

        ' Financial-year rule: with BeginDate 01/04/2023 and EndDate 31/03/2024, "15/06" gives
        ' 15/06/2023 and "10/02" gives 10/02/2024.
        If Val(mMonth) >= 4 And Val(mMonth) <= 12 Then
            mYear = Format(BeginDate, "yyyy")
        Else
            mYear = Format(EndDate, "yyyy")
        End If

        StrTemp = Trim(mDay & "-" & mMonth & "-" & mYear)

        ' Out-of-range or unparseable dates are replaced by the nearer bound rather than rejected,
        ' in dd/MM/yyyy form.
        If Not IsDate(StrTemp) Or StrTemp < BeginDate Then
            SetDate = Format(BeginDate, "dd/MM/yyyy")
            Exit Function
        End If

        If Not IsDate(StrTemp) Or StrTemp > EndDate Then
            SetDate = Format(EndDate, "dd/MM/yyyy")
            Exit Function
        End If

        ' Empty input was parsed like any other text, so here the in-range result is replaced by
        ' the date that DateMode selects.
        If Trim(mInput) = "" Then
            If pDateModeCondition = Date_Mode.From_Date Then
                SetDate = Format(BeginDate, "dd/MM/yyyy")
            ElseIf pDateModeCondition = Date_Mode.End_Date Then
                SetDate = Format(EndDate, "dd/MM/yyyy")
            Else
                SetDate = Format(Today.Date, "dd/MM/yyyy")
            End If
        Else
            SetDate = Trim(mDay & "/" & mMonth & "/" & mYear)
        End If

    End Function

    ''' <summary>
    ''' Handles YesNo_Text. For every other type it only records the text for the next KeyDown.
    ''' </summary>
    Private Sub DALRERIXTextbox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If pInputType = Input_Type.YesNo_Text Then
            ' Every key except Enter, Escape and Tab flips the value, including arrow and modifier
            ' keys. Space is named but is already covered by the first test.
            If (e.KeyCode <> Keys.Enter And e.KeyCode <> Keys.Escape And e.KeyCode <> Keys.Tab) Or e.KeyCode = Keys.Space Then
                ' The comparison is case-sensitive and uses the text as it was at KeyDown, so
                ' "Yes" becomes "No" and anything else, including "no", becomes YesText. The typed
                ' character itself is overwritten.
                If pLastText = pYesText Then
                    Me.Text = pNoText
                Else
                    Me.Text = pYesText
                End If
                Me.SelectionStart = 0
                Me.SelectAll()
            End If
        End If
        ' Refreshed here as well, so a key whose KeyDown went elsewhere still compares against
        ' current text.
        pLastText = Me.Text
    End Sub

    ''' <summary>
    ''' Leave runs before Validated, so formatted numbers are formatted here and again by
    ''' ValidateInput.
    ''' </summary>
    Private Sub DALRERIXTextbox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.BackColor = GlobalBackColor
        ' Only number types that have a format are changed here; without a format, Leave leaves
        ' the digits as typed.
        If (pInputType = Input_Type.Number_Only Or pInputType = Input_Type.Positive_Number) And Trim(pNumberFormat) <> "" Then
            Me.Text = Format(fun.ValX(Me.Text), pNumberFormat)
        ElseIf pInputType = Input_Type.YesNo_Text Then
            ' Empty text, or text matching neither YesText nor NoText ignoring case, is set to
            ' YesText. A case variant such as "no" is kept as typed.
            If Trim(Me.Text) = "" Then
                Me.Text = YesText
            ElseIf UCase(Trim(Me.Text)) <> UCase(YesText) And UCase(Trim(Me.Text)) <> UCase(NoText) Then
                Me.Text = YesText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same conversion as Enter whenever validation succeeds on a focus change, so numbers
    ''' and dates are rewritten even when the user tabs or clicks away.
    ''' </summary>
    Private Sub DALRERIXTextbox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated
        ValidateInput()
    End Sub

End Class
