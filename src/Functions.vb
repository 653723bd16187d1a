' Holds shared helpers for an accounting application. Two small wrappers read and write values in
' INI files through the Windows profile API. The two grid loaders use them through fun to apply
' each report's saved column widths and visibility from the file at GridFilePath, after calling
' LoadGridFile. The other methods stand alone: ConvertWords writes an amount in words with Indian
' grouping and paise, TrimAll makes a compact upper-case key from text, IsCurrentSystem checks
' whether a name or IP refers to this machine, and ValX reads a number from amount text that may
' carry Dr or Cr markers.
Imports System.Text
Imports Microsoft.VisualBasic
Imports AxMSFlexGridLib
Imports System.Windows.Forms
Imports System.Net

Public Class Functions

    ''' <summary>
    ''' A blank or whitespace-only value is replaced by DefaultValue before the write. With the
    ''' default of "" the key is stored empty, and LoadMSFlexGridSettings uses this to clear a
    ''' report's saved layout.
    ''' </summary>
    Public Sub WriteINI(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal FilePath As String, Optional ByVal DefaultValue As String = "")
        If Trim(Value) = "" Then Value = DefaultValue
        WritePrivateProfileString(Section, Key, Value, FilePath)
    End Sub

    Public Function ReadINI(ByVal Section As String, ByVal Key As String, ByVal FilePath As String, Optional ByVal DefaultValue As String = "") As String
        ' The 1000-character buffer limits what can be read, and the profile API truncates longer
        ' values. The API gets "" as its own default, so a missing key and a blank key both end up
        ' returning DefaultValue below.
        Dim RetVal As New StringBuilder(1000)
        GetPrivateProfileString(Section, Key, "", RetVal, 1000, FilePath)
        If Trim(RetVal.ToString()) = "" Then ReadINI = DefaultValue Else ReadINI = RetVal.ToString()
    End Function

    ''' <summary>
    ''' Rupee words come first, then "Paise" with the two-digit fraction, then "Only". On an
    ''' exception it shows a message and returns Nothing.
    ''' </summary>
    Public Function ConvertWords(ByVal pValue As Double) As String
        Dim Count As Object, NNumber As Object
        Dim i As Object
        Dim I_ONE_TO_NINE() As String, I_TEN_TO_NINETEEN() As String, I_CRORE_TO_HUNDRED() As String, I_TWENTY_TO_NINETY() As String
        Dim atens As Object, ateens As Object, aones As Object
        Dim Result As Object, IntegerPart As Object, DeciPart As Object, DeciWords As Object, FinalWords As Object


        Try
            ' The suffixes share their index with Number(). The fifth element is empty, so the
            ' last two digits get no suffix. I_ONE_TO_NINE holds One to Ten at indices 0 to 9.
            I_CRORE_TO_HUNDRED = Split(" Crore, Lakh, Thousand, Hundred,", ",")
            I_TWENTY_TO_NINETY = Split(" Twenty, Thirty, Fourty, Fifty, Sixty, Seventy, Eighty, Ninety", ",")
            I_ONE_TO_NINE = Split(" One, Two, Three, Four, Five, Six, Seven, Eight, Nine, Ten", ",")
            I_TEN_TO_NINETEEN = Split(" Eleven, Twelve, Thirteen, Fourteen, Fifteen, Sixteen, Seventeen, Eighteen, Nineteen", ",")
            Dim Number(0 To 4) As Integer, Actual_String(0 To 4) As String
            ' Rupees are taken after the same rounding to two places as the paise, so 12.999 gives
            ' 13 rupees and no paise.
            IntegerPart = Int(Math.Round(Val(pValue), 2, MidpointRounding.AwayFromZero))
            ' Paise are the last two characters of the value formatted to two decimals, so 12.5
            ' formats as "12.50" and gives 50.
            DeciPart = Val(Microsoft.VisualBasic.Right(Format(Val(pValue), ".00"), 2))
            For i = 1 To 2
                ' In a single-line If, the statement after the colon belongs to the Else, so group
                ' 4 is cleared only in the paise pass. Without this, zero paise would leave the
                ' rupee words for the last two digits in Actual_String(4). Paise never exceed 99,
                ' so only group 4 is read in that pass.
                If i = 1 Then pValue = IntegerPart Else pValue = DeciPart : Actual_String(4) = ""
                ' Adding 1,000,000,000 pads the number to ten digits so fixed right-hand offsets
                ' can slice it, and the leading 1 is never read. For 12345678 the text 1012345678
                ' gives crore 01, lakh 23, thousand 45, hundred 6 and last two 78. Crores are read
                ' as two digits only.
                pValue = 1000000000 + pValue
                pValue = Trim(Str(pValue))
                Number(4) = Val(Microsoft.VisualBasic.Right(pValue, 2))
                Number(3) = Val(Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(pValue, 3), 1))
                Number(2) = Val(Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(pValue, 5), 2))
                Number(1) = Val(Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(pValue, 7), 2))
                Number(0) = Val(Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(pValue, 9), 2))
                For Count = 0 To 4
                    If Number(Count) Then
                        atens = ""
                        aones = ""
                        ateens = ""
                        ' NNumber is the group rounded down to tens. For 45 it is 40, so 45 takes
                        ' the first branch: tens index 40/10-2 = 2 ("Fourty") and ones index 5-1 =
                        ' 4 (Five). Zero groups were already skipped by the test above.
                        NNumber = 10 * Int(Number(Count) / 10)
                        If Number(Count) > 19 And NNumber <> Number(Count) Then
                            atens = I_TWENTY_TO_NINETY(NNumber / 10 - 2)
                            NNumber = Number(Count) - NNumber
                            aones = I_ONE_TO_NINE(NNumber - 1)
                        Else
                            ' Groups 1 to 10 index the ones list directly, exact tens from 20 use
                            ' only the tens word, and 11 to 19 index the teens list starting at 0.
                            If Number(Count) < 11 Then
                                aones = I_ONE_TO_NINE(Number(Count) - 1)
                            ElseIf Number(Count) > 19 And NNumber = Number(Count) Then
                                atens = I_TWENTY_TO_NINETY(NNumber / 10 - 2)
                            Else
                                ateens = I_TEN_TO_NINETEEN(Number(Count) - 11)
                            End If
                        End If
                        Actual_String(Count) = atens + aones + ateens + I_CRORE_TO_HUNDRED(Count)
                    End If
                Next
                ' " And" is put before a lower group when a higher group is nonzero. For example,
                ' 105 reads One Hundred And Five and 1100 reads One Thousand And One Hundred.
                If Number(4) <> 0 And (Number(3) <> 0 Or Number(2) <> 0 Or Number(1) <> 0 Or Number(0) <> 0) Then
                    Actual_String(4) = " And" & Actual_String(4)
                ElseIf Number(4) = 0 And Number(3) <> 0 And (Number(2) <> 0 Or Number(1) <> 0 Or Number(0) <> 0) Then
                    Actual_String(3) = " And" & Actual_String(3)
                ElseIf Number(4) = 0 And Number(3) = 0 And Number(2) <> 0 And (Number(1) <> 0 Or Number(0) <> 0) Then
                    Actual_String(2) = " And" & Actual_String(2)
                ElseIf Number(4) = 0 And Number(3) = 0 And Number(2) = 0 And (Number(1) <> 0 And Number(0) <> 0) Then
                    Actual_String(1) = " And" & Actual_String(1)
                End If

                If i = 1 Then
                    Result = Actual_String(0) & Actual_String(1) & Actual_String(2) & Actual_String(3) & Actual_String(4)
                Else
                    DeciWords = Actual_String(4)
                End If
            Next
            DeciWords = Actual_String(4)
            ' 12.50 gives "Twelve Paise Fifty Only", 0.50 gives "Paise Fifty Only", and zero gives
            ' an empty string. The rupee words carry no unit of their own.
            If Result <> "" And DeciWords <> "" Then
                FinalWords = Result + " Paise" + DeciWords + " Only"
            ElseIf Result <> "" And DeciWords = "" Then
                FinalWords = Result + " Only"
            ElseIf Result = "" And DeciWords <> "" Then
                FinalWords = "Paise" + DeciWords + " Only"
            Else
                FinalWords = ""
            End If

            ConvertWords = Trim(FinalWords)
        Catch ex As Exception
            MsgBox("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : ConvertWords" & vbCrLf & "Module name : modAccounts", MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Spaces, tabs and the listed punctuation are removed and the rest is upper-cased, so "a-b
    ''' c.1" becomes "ABC1". Characters not listed, such as = or [, are kept.
    ''' </summary>
    Public Function TrimAll(ByVal pstrName As String) As String
        Try
            Dim strTemp As String
            strTemp = pstrName

            strTemp = Replace(strTemp, " ", "")
            strTemp = Replace(strTemp, ":", "")
            strTemp = Replace(strTemp, ";", "")
            strTemp = Replace(strTemp, ".", "")
            strTemp = Replace(strTemp, ",", "")
            strTemp = Replace(strTemp, "/", "")
            strTemp = Replace(strTemp, "\", "")
            strTemp = Replace(strTemp, "_", "")
            strTemp = Replace(strTemp, "-", "")
            strTemp = Replace(strTemp, "+", "")
            strTemp = Replace(strTemp, "!", "")
            strTemp = Replace(strTemp, "@", "")
            strTemp = Replace(strTemp, "#", "")
            strTemp = Replace(strTemp, "$", "")
            strTemp = Replace(strTemp, "%", "")
            strTemp = Replace(strTemp, "^", "")
            strTemp = Replace(strTemp, "&", "")
            strTemp = Replace(strTemp, "*", "")
            strTemp = Replace(strTemp, "(", "")
            strTemp = Replace(strTemp, ")", "")
            strTemp = Replace(strTemp, "|", "")
            strTemp = Replace(strTemp, "'", "")
            strTemp = Replace(strTemp, "?", "")
            strTemp = Replace(strTemp, ">", "")
            strTemp = Replace(strTemp, "<", "")
            strTemp = Replace(strTemp, """", "")
            strTemp = Replace(strTemp, vbTab, "")
            strTemp = UCase(strTemp)

            TrimAll = strTemp
        Catch ex As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : TrimAll" & vbCrLf & "Module name : modAccounts", "DALRERIX Tools 1.0")
        End Try
    End Function

    ''' <summary>
    ''' Saved entries look like "(column,width,visible)" and are joined by "#$%". For
    ''' "(0,1200,True)#$%(1,800,False)", column 0 gets width 1200 and column 1 is hidden with width
    ''' 0. Columns at or past pGrid.Cols are skipped.
    ''' </summary>
    Public Sub LoadMSFlexGridSettings(ByRef pGrid As AxMSFlexGrid, ByVal ReportName As String)
        Dim I, Col As Integer, Data() As String, sDataSplit() As String, sSetting As String
        Try
            Call LoadGridFile()
            sSetting = fun.ReadINI("MSFlexGrid", Trim(ReportName), GridFilePath, "")
            Data = Split(sSetting, "#$%")
            Col = pGrid.Cols
            For I = 0 To UBound(Data)
                If Microsoft.VisualBasic.Left(Data(I), 1) = "(" Then Data(I) = Mid(Data(I), 2)
                If Microsoft.VisualBasic.Right(Data(I), 1) = ")" Then Data(I) = Microsoft.VisualBasic.Left(Data(I), Len(Data(I)) - 1)
                If Trim(Data(I)) <> "" Then
                    sDataSplit = Split(Data(I), ",")
                    If Val(sDataSplit(0)) <= (Col - 1) Then
                        If UCase(sDataSplit(2)) = "TRUE" Then
                            pGrid.ColWidth(Val(sDataSplit(0))) = Val(sDataSplit(1))
                        Else
                            pGrid.ColWidth(Val(sDataSplit(0))) = 0
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure, such as an entry with fewer than three fields, clears this report's
            ' stored setting by writing an empty value, so the next load applies nothing.
            fun.WriteINI("MSFlexGrid", Trim(ReportName), "", GridFilePath, "")
            MsgBox(Err.Description & vbCrLf & "The grid setting will be removed...", MsgBoxStyle.Critical, "DALRERIX Tools 1.0")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the same entry format from the DataGrid section. It sets Visible instead of zeroing
    ''' the width, and a hidden column keeps its current width. Column indexes are not checked
    ''' against the grid: one past the last column throws, the error is shown without clearing the
    ''' setting, and later entries are not applied.
    ''' </summary>
    Public Sub LoadDataGridSettings(ByRef pGrid As DataGridView, ByVal ReportName As String)
        Dim I, Col As Integer, Data() As String, sDataSplit() As String, sSetting As String
        Try
            Call LoadGridFile()
            sSetting = fun.ReadINI("DataGrid", Trim(ReportName), GridFilePath, "")
            Data = Split(sSetting, "#$%")
            For I = 0 To UBound(Data)
                If Trim(Data(I)) <> "" Then
                    If Microsoft.VisualBasic.Left(Data(I), 1) = "(" Then Data(I) = Mid(Data(I), 2)
                    If Microsoft.VisualBasic.Right(Data(I), 1) = ")" Then Data(I) = Microsoft.VisualBasic.Left(Data(I), Len(Data(I)) - 1)

                    sDataSplit = Split(Data(I), ",")
                    Col = Val(sDataSplit(0))
                    If UCase(sDataSplit(2)) = "TRUE" Then
                        pGrid.Columns(Col).Width = Val(sDataSplit(1))
                        pGrid.Columns(Col).Visible = True
                    Else
                        pGrid.Columns(Col).Visible = False
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DALRERIX Tools 1.0")
        End Try
    End Sub

    Public Function IsCurrentSystem(ByVal SystemNameOrIPAddress As String) As Boolean
        ' Only the first address of the local host is compared, so a match on any other address of
        ' the machine returns False.
        Dim IP As IPHostEntry = Dns.GetHostByName(Dns.GetHostName())
        Dim SystemName As String
        Dim sIPAddress As String = IP.AddressList(0).ToString()
        SystemName = Dns.GetHostName()
        ' The match ignores case and surrounding spaces. Without a match the function keeps its
        ' default of False.
        If UCase(Trim(SystemNameOrIPAddress)) = UCase(Trim(sIPAddress)) Or UCase(Trim(SystemNameOrIPAddress)) = UCase(Trim(SystemName)) Or UCase(Trim(SystemNameOrIPAddress)) = "LOCALHOST" Then IsCurrentSystem = True
    End Function

    Public Function ValX(ByVal lValue As String) As Double
        ' With On Error Resume Next, a failing step is skipped instead of raised, and the function
        ' returns 0 if nothing was assigned.
        On Error Resume Next
        Dim TempStr As String
        ' Numeric text goes through Str, which writes a period as the decimal separator, because
        ' Val only reads a period. Text that is not numeric, such as "1,250.00 Dr", skips this
        ' step.
        If IsNumeric(lValue) Then
            TempStr = Str(lValue)
        Else
            TempStr = lValue
        End If
        ' Debit and credit markers are stripped in the casings listed, then spaces and commas, so
        ' "1,250.00 Dr" becomes 1250. Both markers give a positive result. Val reads only the
        ' leading number, so anything left after it is ignored.
        TempStr = Trim(Replace(TempStr, "Dr", ""))
        TempStr = Trim(Replace(TempStr, "Cr", ""))
        TempStr = Trim(Replace(TempStr, "cr", ""))
        TempStr = Trim(Replace(TempStr, "dr", ""))

        TempStr = Trim(Replace(TempStr, "CR", ""))
        TempStr = Trim(Replace(TempStr, "DR", ""))
        TempStr = Trim(Replace(TempStr, " ", ""))
        TempStr = Trim(Replace(TempStr, ",", ""))
        ValX = Val(TempStr)
    End Function
End Class
