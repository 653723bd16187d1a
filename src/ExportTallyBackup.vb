''' <summary>
''' Writes the same XML import envelope and element sequence as ExportTally, but indents each line
''' by four spaces per nesting level. CreatXMLFile opens the file and starts the envelope, the three
''' export methods each append one REQUESTDATA block, and FinishXMLFile closes the tags and the
''' file. The single writer field links these calls, so any export must come after CreatXMLFile and
''' before FinishXMLFile. Names, voucher types and narration are escaped with SecurityElement.Escape
''' so that characters such as &amp; and &lt; become entities.
''' </summary>
Public Class ExportTallyBackup

    ''' <summary>
    ''' Opened by CreatXMLFile and closed by FinishXMLFile; every other method writes through it and
    ''' fails if it is not open.
    ''' </summary>
    Dim OutputFile As IO.StreamWriter

    ''' <summary>
    ''' ExportTransaction maps the three values to the ACTION text "Create", "Alter" and "Delete".
    ''' </summary>
    Public Enum EntryFlag
        Entry_Create = 0
        Entry_Alter = 1
        Entry_Delete = 2
    End Enum

    ''' <summary>
    ''' This StreamWriter constructor overwrites an existing file rather than appending to it.
    ''' </summary>
    Public Sub CreatXMLFile(ByVal FileName As String)
        OutputFile = New IO.StreamWriter(FileName)
        OutputFile.WriteLine("<ENVELOPE>")
        OutputFile.WriteLine("<HEADER>")
        OutputFile.WriteLine("    <TALLYREQUEST>Import Data</TALLYREQUEST>")
        OutputFile.WriteLine("</HEADER>")
        OutputFile.WriteLine("<BODY>")
        OutputFile.WriteLine("    <IMPORTDATA>")

    End Sub

    ''' <summary>
    ''' Writes one group master. The escaped name fills NAME, RESERVEDNAME and the NAME.LIST entry
    ''' alike.
    ''' </summary>
    Public Sub ExportGroup(ByVal GroupName As String, ByVal ParentName As String)
        OutputFile.WriteLine("    <REQUESTDATA>")
        OutputFile.WriteLine("        <TALLYMESSAGE xmlns:UDF=""TallyUDF"">")
        OutputFile.WriteLine("            <GROUP NAME=""" & Security.SecurityElement.Escape(GroupName) & """ RESERVEDNAME=""" & Security.SecurityElement.Escape(GroupName) & """>")
        OutputFile.WriteLine("                <NAME.LIST>")
        OutputFile.WriteLine("                    <NAME>" & Security.SecurityElement.Escape(GroupName) & "</NAME>")
        OutputFile.WriteLine("                </NAME.LIST>")
        ' A parent of "" or "   " produces an empty PARENT element. Otherwise the parent text is
        ' escaped without trimming.
        If Trim(ParentName) = "" Then
            OutputFile.WriteLine("                <PARENT/>")
        Else
            OutputFile.WriteLine("                <PARENT>" & Security.SecurityElement.Escape(ParentName) & "</PARENT>")
        End If
        ' These flags and the sort position of 70 are fixed and do not depend on any argument.
        OutputFile.WriteLine("                <ISDEEMEDPOSITIVE>No</ISDEEMEDPOSITIVE>")
        OutputFile.WriteLine("                <ISSUBLEDGER>No</ISSUBLEDGER>")
        OutputFile.WriteLine("                <ISREVENUE>No</ISREVENUE>")
        OutputFile.WriteLine("                <TRACKNEGATIVEBALANCES>No</TRACKNEGATIVEBALANCES>")
        OutputFile.WriteLine("                <ISBILLWISEON>No</ISBILLWISEON>")
        OutputFile.WriteLine("                <ISCOSTCENTRESON>No</ISCOSTCENTRESON>")
        OutputFile.WriteLine("                <AFFECTSSTOCK>No</AFFECTSSTOCK>")
        OutputFile.WriteLine("                <ISCONDENSED>No</ISCONDENSED>")
        OutputFile.WriteLine("                <ISADDABLE>No</ISADDABLE>")
        OutputFile.WriteLine("                <SORTPOSITION> 70</SORTPOSITION>")
        OutputFile.WriteLine("            </GROUP>")
        OutputFile.WriteLine("        </TALLYMESSAGE>")
        OutputFile.WriteLine("    </REQUESTDATA>")

    End Sub

    ''' <summary>
    ''' Writes one ledger master. The currency "Rs" and cost centres "Yes" are fixed, and the parent
    ''' is written even when it is empty.
    ''' </summary>
    Public Sub ExportLedger(ByVal LedgerName As String, ByVal ParentName As String)

        OutputFile.WriteLine("    <REQUESTDATA>")
        OutputFile.WriteLine("        <TALLYMESSAGE xmlns:UDF=""TallyUDF"">")
        OutputFile.WriteLine("            <LEDGER NAME=""" & Security.SecurityElement.Escape(LedgerName) & """ RESERVEDNAME=""" & Security.SecurityElement.Escape(LedgerName) & """>")
        OutputFile.WriteLine("                <NAME.LIST>")
        OutputFile.WriteLine("                    <NAME>" & Security.SecurityElement.Escape(LedgerName) & "</NAME>")
        OutputFile.WriteLine("                </NAME.LIST>")
        OutputFile.WriteLine("                <ISINTERESTON>No</ISINTERESTON>")
        OutputFile.WriteLine("                <PARENT>" & Security.SecurityElement.Escape(ParentName) & "</PARENT>")
        OutputFile.WriteLine("                <CURRENCYNAME>Rs</CURRENCYNAME>")
        OutputFile.WriteLine("                <ISBILLWISEON>No</ISBILLWISEON>")
        OutputFile.WriteLine("                <ISCOSTCENTRESON>Yes</ISCOSTCENTRESON>")
        OutputFile.WriteLine("                <AFFECTSSTOCK>No</AFFECTSSTOCK>")
        OutputFile.WriteLine("                <ISCONDENSED>No</ISCONDENSED>")
        OutputFile.WriteLine("                <SORTPOSITION> 1000</SORTPOSITION>")
        OutputFile.WriteLine("                <INTERESTONBILLWISE>No</INTERESTONBILLWISE>")
        OutputFile.WriteLine("                <OVERRIDEINTEREST>No</OVERRIDEINTEREST>")
        OutputFile.WriteLine("                <OVERRIDEADVINTEREST>No</OVERRIDEADVINTEREST>")
        OutputFile.WriteLine("            </LEDGER>")
        OutputFile.WriteLine("        </TALLYMESSAGE>")
        OutputFile.WriteLine("    </REQUESTDATA>")

    End Sub

    ''' <summary>
    ''' Writes a voucher header from the arguments, then one ALLLEDGERENTRIES.LIST per
    ''' comma-separated entry, and then closes the voucher, message and request blocks.
    ''' </summary>
    Public Sub ExportTransaction(ByVal VoucherID As Long, ByVal VoucherDate As Date, ByVal VucherType As String, ByVal PartyLedger As String, ByVal Narration As String, ByVal EntriesCollectionCommaDeliminate As String, ByVal Flag As EntryFlag)
        Dim I As Integer
        ' Acts as the fallback ACTION when Flag holds a value outside the enum.
        Dim TypeOfOperation As String = "Create"

        If Flag = EntryFlag.Entry_Create Then
            TypeOfOperation = "Create"

        ElseIf Flag = EntryFlag.Entry_Alter Then
            TypeOfOperation = "Alter"

        ElseIf Flag = EntryFlag.Entry_Delete Then
            TypeOfOperation = "Delete"

        End If

        ' The VoucherID text is left-padded with zeros and cut to its last eight characters. For
        ' example, 7 becomes "00000007" and 987654321 becomes "87654321", so IDs longer than eight
        ' digits can share a suffix.
        Dim VoucherGUID As String = "dalrerix66bab-e82c-4917-be85-7de49d66bgct-" & Right("00000000" & Trim(Str(VoucherID)), 8)

        OutputFile.WriteLine("    <REQUESTDATA>")
        OutputFile.WriteLine("        <TALLYMESSAGE xmlns:UDF=""TallyUDF"">")
        ' REMOTEID and GUID carry the same built ID. VCHTYPE and VOUCHERTYPENAME carry the same
        ' trimmed, escaped type.
        OutputFile.WriteLine("            <VOUCHER REMOTEID=""" & Trim(VoucherGUID) & """ VCHTYPE=""" & Security.SecurityElement.Escape(Trim(VucherType)) & """ ACTION=""" & TypeOfOperation & """>")
        OutputFile.WriteLine("                <ISOPTIONAL>No</ISOPTIONAL>")
        OutputFile.WriteLine("                <USEFORGAINLOSS>No</USEFORGAINLOSS>")
        OutputFile.WriteLine("                <USEFORCOMPOUND>No</USEFORCOMPOUND>")
        OutputFile.WriteLine("                <VOUCHERTYPENAME>" & Security.SecurityElement.Escape(Trim(VucherType)) & "</VOUCHERTYPENAME>")
        OutputFile.WriteLine("                <DATE>" & Format(VoucherDate, "yyyyMMdd") & "</DATE>")
        OutputFile.WriteLine("                <EFFECTIVEDATE>" & Format(VoucherDate, "yyyyMMdd") & "</EFFECTIVEDATE>")
        OutputFile.WriteLine("                <ISCANCELLED>No</ISCANCELLED>")
        OutputFile.WriteLine("                <USETRACKINGNUMBER>No</USETRACKINGNUMBER>")
        OutputFile.WriteLine("                <ISPOSTDATED>No</ISPOSTDATED>")
        OutputFile.WriteLine("                <ISINVOICE>No</ISINVOICE>")
        OutputFile.WriteLine("                <DIFFACTUALQTY>No</DIFFACTUALQTY>")
        ' VOUCHERNUMBER and ALTERID both hold VoucherID as trimmed decimal text, e.g. "42".
        OutputFile.WriteLine("                <VOUCHERNUMBER>" & Trim(Str(VoucherID)) & "</VOUCHERNUMBER>")
        OutputFile.WriteLine("                <PARTYLEDGERNAME>" & Security.SecurityElement.Escape(Trim(PartyLedger)) & "</PARTYLEDGERNAME>")
        OutputFile.WriteLine("                <NARRATION>" & Security.SecurityElement.Escape(Trim(Narration)) & "</NARRATION>")
        OutputFile.WriteLine("                <GUID>" & Trim(VoucherGUID) & "</GUID>")
        OutputFile.WriteLine("                <ALTERID>" & Trim(Str(VoucherID)) & "</ALTERID>")

        ' The entries string must end with a comma, because the last split piece is skipped. "x,"
        ' writes one entry, "x" writes none, and an empty string writes none.
        Dim AllEntries() As String = Split(EntriesCollectionCommaDeliminate, ",")
        For I = 0 To UBound(AllEntries) - 1

            OutputFile.WriteLine("                <ALLLEDGERENTRIES.LIST>")
            OutputFile.WriteLine("                    <REMOVEZEROENTRIES>No</REMOVEZEROENTRIES>")
            ' Every entry is marked deemed-positive, so the direction of an entry is carried only
            ' by the sign of its amount.
            OutputFile.WriteLine("                    <ISDEEMEDPOSITIVE>Yes</ISDEEMEDPOSITIVE>")
            OutputFile.WriteLine("                    <LEDGERFROMITEM>No</LEDGERFROMITEM>")
            ' The ledger name is taken from the first 50 characters of the entry, so names are
            ' expected to be padded to that width.
            OutputFile.WriteLine("                    <LEDGERNAME>" & Security.SecurityElement.Escape(Trim(Microsoft.VisualBasic.Left(AllEntries(I), 50))) & "</LEDGERNAME>")
            ' The amount comes from the last 20 characters through Val and is formatted with two
            ' decimals. For example, "250" becomes "250.00", and text without a number becomes
            ' "0.00".
            OutputFile.WriteLine("                    <AMOUNT>" & Format(Val(Microsoft.VisualBasic.Right(AllEntries(I), 20)), "0.00") & "</AMOUNT>")
            OutputFile.WriteLine("                </ALLLEDGERENTRIES.LIST>")
        Next I

        OutputFile.WriteLine("            </VOUCHER>")
        OutputFile.WriteLine("        </TALLYMESSAGE>")
        OutputFile.WriteLine("    </REQUESTDATA>")

    End Sub

    ''' <summary>
    ''' Closes the IMPORTDATA, BODY and ENVELOPE tags opened by CreatXMLFile, then closes the writer
    ''' so the buffered output reaches the file.
    ''' </summary>
    Public Sub FinishXMLFile()
        OutputFile.WriteLine("    </IMPORTDATA>")
        OutputFile.WriteLine("</BODY>")
        OutputFile.WriteLine("</ENVELOPE>")
        OutputFile.Close()
    End Sub

   

End Class
