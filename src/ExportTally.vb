''' <summary>
''' Builds an XML import envelope in a text file by writing lines in sequence. CreatXMLFile opens
''' the file and writes the opening ENVELOPE, HEADER, BODY and IMPORTDATA tags. ExportGroup,
''' ExportLedger and ExportTransaction each then append one self-contained REQUESTDATA block.
''' FinishXMLFile writes the matching closing tags and closes the file. The shared writer is the
''' only state, so CreatXMLFile must run first and FinishXMLFile last. Free text is passed through
''' SecurityElement.Escape before it is written.
''' </summary>
Public Class ExportTally

    ''' <summary>
    ''' Set only by CreatXMLFile and closed by FinishXMLFile; every export method writes through it
    ''' and needs it open.
    ''' </summary>
    Dim OutputFile As IO.StreamWriter

    ''' <summary>
    ''' Chooses the ACTION attribute that ExportTransaction writes on a voucher.
    ''' </summary>
    Public Enum EntryFlag
        Entry_Create = 0
        Entry_Alter = 1
        Entry_Delete = 2
    End Enum

    ''' <summary>
    ''' Passing False as the append flag replaces any existing file content rather than adding to
    ''' it.
    ''' </summary>
    Public Sub CreatXMLFile(ByVal FileName As String)

        OutputFile = New IO.StreamWriter(FileName, False)
        OutputFile.WriteLine("<ENVELOPE>")
        OutputFile.WriteLine("<HEADER>")
        OutputFile.WriteLine("<TALLYREQUEST>Import Data</TALLYREQUEST>")
        OutputFile.WriteLine("</HEADER>")
        OutputFile.WriteLine("<BODY>")
        OutputFile.WriteLine("<IMPORTDATA>")

    End Sub

    ''' <summary>
    ''' The group name is escaped and written three times, as NAME, RESERVEDNAME and the single
    ''' NAME.LIST entry, so a name such as "A &amp; B" appears as "A &amp;amp; B" in each.
    ''' </summary>
    Public Sub ExportGroup(ByVal GroupName As String, ByVal ParentName As String)
        OutputFile.WriteLine("<REQUESTDATA>")
        OutputFile.WriteLine("<TALLYMESSAGE xmlns:UDF=""TallyUDF"">")
        OutputFile.WriteLine("<GROUP NAME=""" & Security.SecurityElement.Escape(GroupName) & """ RESERVEDNAME=""" & Security.SecurityElement.Escape(GroupName) & """>")
        OutputFile.WriteLine("<NAME.LIST>")
        OutputFile.WriteLine("<NAME>" & Security.SecurityElement.Escape(GroupName) & "</NAME>")
        OutputFile.WriteLine("</NAME.LIST>")
        ' A blank or whitespace-only parent gives an empty PARENT element. Any other parent is
        ' written untrimmed.
        If Trim(ParentName) = "" Then
            OutputFile.WriteLine("<PARENT/>")
        Else
            OutputFile.WriteLine("<PARENT>" & Security.SecurityElement.Escape(ParentName) & "</PARENT>")
        End If
        OutputFile.WriteLine("<ISDEEMEDPOSITIVE>No</ISDEEMEDPOSITIVE>")
        OutputFile.WriteLine("<ISSUBLEDGER>No</ISSUBLEDGER>")
        OutputFile.WriteLine("<ISREVENUE>No</ISREVENUE>")
        OutputFile.WriteLine("<TRACKNEGATIVEBALANCES>No</TRACKNEGATIVEBALANCES>")
        OutputFile.WriteLine("<ISBILLWISEON>No</ISBILLWISEON>")
        OutputFile.WriteLine("<ISCOSTCENTRESON>No</ISCOSTCENTRESON>")
        OutputFile.WriteLine("<AFFECTSSTOCK>No</AFFECTSSTOCK>")
        OutputFile.WriteLine("<ISCONDENSED>No</ISCONDENSED>")
        OutputFile.WriteLine("<ISADDABLE>No</ISADDABLE>")
        OutputFile.WriteLine("<SORTPOSITION> 70</SORTPOSITION>")
        OutputFile.WriteLine("</GROUP>")
        OutputFile.WriteLine("</TALLYMESSAGE>")
        OutputFile.WriteLine("</REQUESTDATA>")

    End Sub

    ''' <summary>
    ''' Unlike ExportGroup, the parent is always written as a PARENT element with content, even when
    ''' it is blank.
    ''' </summary>
    Public Sub ExportLedger(ByVal LedgerName As String, ByVal ParentName As String)

        OutputFile.WriteLine("<REQUESTDATA>")
        OutputFile.WriteLine("<TALLYMESSAGE xmlns:UDF=""TallyUDF"">")
        OutputFile.WriteLine("<LEDGER NAME=""" & Security.SecurityElement.Escape(LedgerName) & """ RESERVEDNAME=""" & Security.SecurityElement.Escape(LedgerName) & """>")
        OutputFile.WriteLine("<NAME.LIST>")
        OutputFile.WriteLine("<NAME>" & Security.SecurityElement.Escape(LedgerName) & "</NAME>")
        OutputFile.WriteLine("</NAME.LIST>")
        OutputFile.WriteLine("<ISINTERESTON>No</ISINTERESTON>")
        OutputFile.WriteLine("<PARENT>" & Security.SecurityElement.Escape(ParentName) & "</PARENT>")
        OutputFile.WriteLine("<CURRENCYNAME>Rs</CURRENCYNAME>")
        OutputFile.WriteLine("<ISBILLWISEON>No</ISBILLWISEON>")
        OutputFile.WriteLine("<ISCOSTCENTRESON>Yes</ISCOSTCENTRESON>")
        OutputFile.WriteLine("<AFFECTSSTOCK>No</AFFECTSSTOCK>")
        OutputFile.WriteLine("<ISCONDENSED>No</ISCONDENSED>")
        OutputFile.WriteLine("<SORTPOSITION> 1000</SORTPOSITION>")
        OutputFile.WriteLine("<INTERESTONBILLWISE>No</INTERESTONBILLWISE>")
        OutputFile.WriteLine("<OVERRIDEINTEREST>No</OVERRIDEINTEREST>")
        OutputFile.WriteLine("<OVERRIDEADVINTEREST>No</OVERRIDEADVINTEREST>")
        OutputFile.WriteLine("</LEDGER>")
        OutputFile.WriteLine("</TALLYMESSAGE>")
        OutputFile.WriteLine("</REQUESTDATA>")

    End Sub

    ''' <summary>
    ''' The header comes from the arguments, and each comma-separated piece of the entries string
    ''' becomes one ledger-entry list.
    ''' </summary>
    Public Sub ExportTransaction(ByVal VoucherID As Long, ByVal VoucherDate As Date, ByVal VucherType As String, ByVal PartyLedger As String, ByVal Narration As String, ByVal EntriesCollectionCommaDeliminate As String, ByVal Flag As EntryFlag)
        Dim I As Integer
        ' The initial "Create" stays in place when Flag matches none of the three members.
        Dim TypeOfOperation As String = "Create"

        If Flag = EntryFlag.Entry_Create Then
            TypeOfOperation = "Create"

        ElseIf Flag = EntryFlag.Entry_Alter Then
            TypeOfOperation = "Alter"

        ElseIf Flag = EntryFlag.Entry_Delete Then
            TypeOfOperation = "Delete"

        End If

        ' The ID is a fixed prefix plus VoucherID padded to eight digits. Str(42) gives " 42",
        ' which Trim turns into "42"; padding gives "0000000042", and Right keeps "00000042". Only
        ' the last eight digits survive, so 123456789 and 23456789 produce the same ID.
        Dim VoucherGUID As String = "dalrerix66bab-e82c-4917-be85-7de49d66bgct-" & Right("00000000" & Trim(Str(VoucherID)), 8)

        OutputFile.WriteLine("<REQUESTDATA>")
        OutputFile.WriteLine("<TALLYMESSAGE xmlns:UDF=""TallyUDF"">")
        OutputFile.WriteLine("<VOUCHER REMOTEID=""" & Trim(VoucherGUID) & """ VCHTYPE=""" & Security.SecurityElement.Escape(Trim(VucherType)) & """ ACTION=""" & TypeOfOperation & """>")
        OutputFile.WriteLine("<ISOPTIONAL>No</ISOPTIONAL>")
        OutputFile.WriteLine("<USEFORGAINLOSS>No</USEFORGAINLOSS>")
        OutputFile.WriteLine("<USEFORCOMPOUND>No</USEFORCOMPOUND>")
        OutputFile.WriteLine("<VOUCHERTYPENAME>" & Security.SecurityElement.Escape(Trim(VucherType)) & "</VOUCHERTYPENAME>")
        ' The date is written as eight digits in year, month, day order, with no separators.
        OutputFile.WriteLine("<DATE>" & Format(VoucherDate, "yyyyMMdd") & "</DATE>")
        OutputFile.WriteLine("<EFFECTIVEDATE>" & Format(VoucherDate, "yyyyMMdd") & "</EFFECTIVEDATE>")
        OutputFile.WriteLine("<ISCANCELLED>No</ISCANCELLED>")
        OutputFile.WriteLine("<USETRACKINGNUMBER>No</USETRACKINGNUMBER>")
        OutputFile.WriteLine("<ISPOSTDATED>No</ISPOSTDATED>")
        OutputFile.WriteLine("<ISINVOICE>No</ISINVOICE>")
        OutputFile.WriteLine("<DIFFACTUALQTY>No</DIFFACTUALQTY>")
        OutputFile.WriteLine("<VOUCHERNUMBER>" & Trim(Str(VoucherID)) & "</VOUCHERNUMBER>")
        OutputFile.WriteLine("<PARTYLEDGERNAME>" & Security.SecurityElement.Escape(Trim(PartyLedger)) & "</PARTYLEDGERNAME>")
        OutputFile.WriteLine("<NARRATION>" & Security.SecurityElement.Escape(Trim(Narration)) & "</NARRATION>")
        OutputFile.WriteLine("<GUID>" & Trim(VoucherGUID) & "</GUID>")
        OutputFile.WriteLine("<ALTERID>" & Trim(Str(VoucherID)) & "</ALTERID>")

        ' The loop stops at UBound minus one, so the piece after the last comma is never written.
        ' Every entry must therefore be followed by a comma. For example, "a,b," splits into three
        ' pieces and writes two entries. An empty string splits into a single piece and writes
        ' none.
        Dim AllEntries() As String = Split(EntriesCollectionCommaDeliminate, ",")
        For I = 0 To UBound(AllEntries) - 1

            OutputFile.WriteLine("<ALLLEDGERENTRIES.LIST>")
            OutputFile.WriteLine("<REMOVEZEROENTRIES>No</REMOVEZEROENTRIES>")
            OutputFile.WriteLine("<ISDEEMEDPOSITIVE>Yes</ISDEEMEDPOSITIVE>")
            OutputFile.WriteLine("<LEDGERFROMITEM>No</LEDGERFROMITEM>")
            ' Each entry is read by position. Its first 50 characters, trimmed, form the ledger
            ' name, and its last 20 characters hold the amount. An entry shorter than 70
            ' characters makes the two regions overlap.
            OutputFile.WriteLine("<LEDGERNAME>" & Security.SecurityElement.Escape(Trim(Microsoft.VisualBasic.Left(AllEntries(I), 50))) & "</LEDGERNAME>")
            ' Val parses leading numeric text and returns 0 when there is none. So "   -1500.5"
            ' becomes "-1500.50", and non-numeric text becomes "0.00".
            OutputFile.WriteLine("<AMOUNT>" & Format(Val(Microsoft.VisualBasic.Right(AllEntries(I), 20)), "0.00") & "</AMOUNT>")
            OutputFile.WriteLine("</ALLLEDGERENTRIES.LIST>")
        Next I

        OutputFile.WriteLine("</VOUCHER>")
        OutputFile.WriteLine("</TALLYMESSAGE>")
        OutputFile.WriteLine("</REQUESTDATA>")

    End Sub

    ''' <summary>
    ''' Closing the writer flushes buffered lines to disk. Without this call the file can be left
    ''' truncated and without its closing tags.
    ''' </summary>
    Public Sub FinishXMLFile()
        OutputFile.WriteLine("</IMPORTDATA>")
        OutputFile.WriteLine("</BODY>")
        OutputFile.WriteLine("</ENVELOPE>")
        OutputFile.Close()
    End Sub

   

End Class
