Imports VelbeRel

''' <summary>
''' Writes Tally XML files through both exporters and reads them back as lines or as an XML
''' document.
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' Entries are fixed-width pairs: a 50-character ledger name and a 20-character amount, each
    ''' pair ended by a comma. "Unended" has no comma, and the tests expect it to be left out.
    ''' </summary>
    Private Shared ReadOnly Entries As String = "Cash".PadRight(50) & "250".PadLeft(20) & "," & "Sales".PadRight(50) & "-250.5".PadLeft(20) & "," & "Unended".PadRight(50) & "9".PadLeft(20)

    <Fact>
    Public Sub ExportTallyWritesGroupsLedgerAndVouchers()
        Dim path As String = IO.Path.GetTempFileName()
        Dim tally As New ExportTally
        ' The calls follow the order the file needs: create, then groups and ledgers, then
        ' vouchers, then FinishXMLFile, which closes the envelope.
        tally.CreatXMLFile(path)
        ' A parent of one space is written as an empty PARENT element.
        tally.ExportGroup("Sundry", " ")
        tally.ExportGroup("Debtors", "Sundry")
        tally.ExportLedger("Ravi", "Debtors")
        ' One voucher is written for each EntryFlag value. The counts of three below expect each
        ' ended entry once per voucher.
        For Each flag As ExportTally.EntryFlag In [Enum].GetValues(GetType(ExportTally.EntryFlag))
            tally.ExportTransaction(123456789, New Date(2024, 5, 7), "Journal", "Ravi", "Note", Entries, flag)
        Next
        tally.FinishXMLFile()
        Dim lines() As String = IO.File.ReadAllLines(path)

        Assert.Equal("<ENVELOPE>", lines(0))
        Assert.Equal("</ENVELOPE>", lines.Last())
        Dim group As Integer = Array.IndexOf(lines, "<GROUP NAME=""Sundry"" RESERVEDNAME=""Sundry"">")
        Assert.Equal(New String() {"<NAME.LIST>", "<NAME>Sundry</NAME>", "</NAME.LIST>", "<PARENT/>"}, lines.Skip(group + 1).Take(4))
        Assert.Contains("<PARENT>Sundry</PARENT>", lines)
        Assert.Contains("<LEDGER NAME=""Ravi"" RESERVEDNAME=""Ravi"">", lines)
        Assert.Contains("<PARENT>Debtors</PARENT>", lines)
        For Each action As String In {"Create", "Alter", "Delete"}
            ' The id ends in the voucher number's last eight digits: 123456789 gives 23456789, and
            ' 7 gives 00000007 in the backup test.
            Assert.Contains("<VOUCHER REMOTEID=""dalrerix66bab-e82c-4917-be85-7de49d66bgct-23456789"" VCHTYPE=""Journal"" ACTION=""" & action & """>", lines)
        Next
        Assert.Contains("<DATE>20240507</DATE>", lines)
        Assert.Contains("<GUID>dalrerix66bab-e82c-4917-be85-7de49d66bgct-23456789</GUID>", lines)
        Assert.Equal(3, lines.Count(Function(l) l = "<LEDGERNAME>Cash</LEDGERNAME>"))
        ' Amounts are written with two decimals, so 250 becomes 250.00 and -250.5 becomes -250.50.
        Assert.Equal(3, lines.Count(Function(l) l = "<AMOUNT>250.00</AMOUNT>"))
        Assert.Equal(3, lines.Count(Function(l) l = "<AMOUNT>-250.50</AMOUNT>"))
        Assert.DoesNotContain("<LEDGERNAME>Unended</LEDGERNAME>", lines)
    End Sub

    <Fact>
    Public Sub ExportTallyBackupIndents()
        Dim path As String = IO.Path.GetTempFileName()
        Dim tally As New ExportTallyBackup
        tally.CreatXMLFile(path)
        tally.ExportGroup("Debtors", "")
        tally.ExportLedger("Ravi", "Debtors")
        ' The same calls as ExportTally, and the lines checked here must carry their nesting as
        ' leading spaces.
        tally.ExportTransaction(7, New Date(2024, 5, 7), "Payment", "Ravi", "Note", Entries, ExportTallyBackup.EntryFlag.Entry_Alter)
        tally.FinishXMLFile()
        Dim lines() As String = IO.File.ReadAllLines(path)
        Assert.Contains("    <IMPORTDATA>", lines)
        Assert.Contains("                <PARENT/>", lines)
        Assert.Contains("            <LEDGER NAME=""Ravi"" RESERVEDNAME=""Ravi"">", lines)
        Assert.Contains(lines, Function(l) l.Trim() = "<VOUCHER REMOTEID=""dalrerix66bab-e82c-4917-be85-7de49d66bgct-00000007"" VCHTYPE=""Payment"" ACTION=""Alter"">" AndAlso l.StartsWith("    "))
        Assert.Contains(lines, Function(l) l.Trim() = "<AMOUNT>250.00</AMOUNT>" AndAlso l.StartsWith("    "))
        Assert.DoesNotContain(lines, Function(l) l.Contains("Unended"))
    End Sub

    <Fact>
    Public Sub ExportsEscapeNamesAndNarrations()
        ' The name holds each XML special character: ampersand, quotes and angle brackets.
        Const Name As String = "Shah & ""Sons"" <HUF>"
        ' Both exporters are used late-bound through Object, so the flag can be passed as the
        ' plain value 0.
        For Each tally As Object In {New ExportTally, New ExportTallyBackup}
            Dim path As String = IO.Path.GetTempFileName()
            tally.CreatXMLFile(path)
            tally.ExportGroup(Name, Name)
            tally.ExportLedger(Name, Name)
            ' The entry ends with a comma, so its ledger is exported and counted.
            tally.ExportTransaction(7, New Date(2024, 5, 7), Name, Name, Name, Name.PadRight(50) & "1".PadLeft(20) & ",", 0)
            tally.FinishXMLFile()
            ' Every name, parent, voucher type, party, narration and entry ledger reads back whole.
            Dim document = Xml.Linq.XDocument.Load(path)
            Dim texts = From e In document.Descendants() Where {"NAME", "PARENT", "VOUCHERTYPENAME", "PARTYLEDGERNAME", "NARRATION", "LEDGERNAME"}.Contains(e.Name.LocalName) Select e.Value
            Dim attributes = From a In document.Descendants().Attributes() Where {"NAME", "RESERVEDNAME", "VCHTYPE"}.Contains(a.Name.LocalName) Select a.Value
            ' Thirteen is the number of places the one group, ledger and voucher put the name
            ' across these elements and attributes. Each must parse back unchanged.
            Assert.Equal(Enumerable.Repeat(Name, 13), texts.Concat(attributes))
        Next
    End Sub
End Class
