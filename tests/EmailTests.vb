Imports VelbeRel

''' <summary>Against the MariaDB and SMTP servers that the test command starts on this machine.</summary>
Public Class EmailTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own project name. Outbox
    ''' filters on that name, so rows left by other tests in the shared mail database are never
    ''' counted.
    ''' </summary>
    Private ReadOnly Project As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 12)

    Private Function Manager() As Email
        Dim mail As New Email
        mail.Show()
        mail.MySQLProperties("localhost", "velberel", "velberel", "3306")
        mail.MailProperties(Project, "office@example.com", "localhost", "mailer", "secret", "2525")
        Return mail
    End Function

    ''' <summary>This project's outbox rows, as "to|subject", in mail_id order.</summary>
    Private Function Outbox() As List(Of String)
        ' Reads the outbox straight from the database, with no help from the form, so the tests
        ' can compare stored rows with what the grid shows.
        Dim db As New ADODB.Connection
        db.Open("DRIVER={MySQL ODBC 5.1 Driver};SERVER=localhost;DATABASE=mail;UID=liame;PWD=MAIL_DB_PASSWORD;OPTION=3;port=3306")
        ' Adding 0 makes MySQL compare mail_id as a number, so mail 10 sorts after mail 9 rather
        ' than between 1 and 2.
        Dim command As New ADODB.Command With {.ActiveConnection = db, .CommandText = "select * from outbox where project_name=? order by mail_id+0"}
        command.Parameters.Append(command.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Project.Length, Project))
        Dim rows As New ADODB.Recordset
        rows.Open(command)
        Outbox = New List(Of String)
        Do While Not rows.EOF
            Outbox.Add(rows.Fields("mail_to").Value & "|" & rows.Fields("mail_subject").Value)
            rows.MoveNext()
        Loop
        db.Close()
    End Function

    ''' <summary>
    ''' Cells 3 and 4 hold the recipient and subject. The empty new row is skipped. Rows come in
    ''' grid order, which is why callers sort or look up by value.
    ''' </summary>
    Private Shared Function Listed(ByVal mail As Email) As List(Of String)
        Dim grid = Dialogs.Find(Of DataGridView)(mail, "grdMail")
        Return (From row As DataGridViewRow In grid.Rows Where Not row.IsNewRow Select CStr(row.Cells(3).Value & "|" & row.Cells(4).Value)).ToList()
    End Function

    <Fact>
    Public Sub AddToMailQueuesAndSendDelivers()
        Dim mail As Email = Manager()
        Dim attachment As String = IO.Path.Combine(IO.Path.GetTempPath(), Project & ".txt")
        IO.File.WriteAllText(attachment, "attached text")
        mail.AddToMail("ravi@example.com", Project & " first", "Body one", "")
        mail.AddToMail("asha@example.com,dev@example.com", Project & " second", "Body two", attachment)
        Dim expected As New List(Of String) From {"ravi@example.com|" & Project & " first", "asha@example.com,dev@example.com|" & Project & " second"}
        Assert.Equal(expected, Outbox())
        ' The grid is sorted before comparing because it need not list rows in the outbox's
        ' numeric order.
        Assert.Equal(expected.OrderBy(Function(row) row), Listed(mail).OrderBy(Function(row) row))

        ' Run would collect any message box that sending opens; none is expected. The sent rows
        ' leave both the outbox and the grid.
        Dim texts = Dialogs.Run(Sub() Dialogs.Find(Of Button)(mail, "btnSend").PerformClick())
        Assert.Empty(texts)
        Assert.Empty(Outbox())
        Assert.Empty(Listed(mail))

        Dim log As String = ""
        ' Polls the log named by SMTP_LOG for up to five seconds, until the second mail has been
        ' written.
        Dialogs.Pump(5000, Function()
                               log = IO.File.ReadAllText(Environment.GetEnvironmentVariable("SMTP_LOG"))
                               Return log.Contains(Project & " second") And log.Contains("Body two")
                           End Function)
        ' Each message is cut from its Subject line to the next END MESSAGE marker, so a body is
        ' checked only within its own message.
        Dim first As String = log.Substring(log.IndexOf("Subject: " & Project & " first"))
        Dim second As String = log.Substring(log.IndexOf("Subject: " & Project & " second"))
        Assert.Contains("Body one", first.Substring(0, first.IndexOf("END MESSAGE")))
        Assert.Contains("To: ravi@example.com", log)
        ' The comma-separated recipient list reaches the server as one To header, written with ",
        ' " between the addresses.
        Assert.Contains("To: asha@example.com, dev@example.com", log)
        Assert.Contains("From: office@example.com", log)
        second = second.Substring(0, second.IndexOf("END MESSAGE"))
        Assert.Contains("Body two", second)
        Assert.Contains(Project & ".txt", second)
        ' The attachment's text must appear in Base64 inside the second message.
        Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("attached text")), second)
        mail.Close()
    End Sub

    <Fact>
    Public Sub FirstUseCreatesTheDatabaseAndNumbersMailsPastNine()
        Dim db As New ADODB.Connection
        db.Open("DRIVER={MySQL ODBC 5.1 Driver};SERVER=localhost;UID=velberel;PWD=velberel;port=3306")
        ' The mail database is dropped so that Manager has to create it again. The Run around
        ' Manager expects this to happen without any message box.
        db.Execute("DROP DATABASE IF EXISTS mail")
        db.Close()
        Dim mail As Email = Nothing
        Assert.Empty(Dialogs.Run(Sub() mail = Manager()))
        ' Eleven mails take the ids from one digit to two. The outbox must still read 1 to 11 in
        ' order.
        For i As Integer = 1 To 11
            mail.AddToMail("ravi@example.com", "Mail " & i, "Body", "")
        Next
        Assert.Equal(Enumerable.Range(1, 11).Select(Function(i) "ravi@example.com|Mail " & i), Outbox())
        Dim grid = Dialogs.Find(Of DataGridView)(mail, "grdMail")
        ' Column 0 holds mail_id. From a fresh database the ids start at 1 and follow the order of
        ' adding.
        Assert.Equal(Enumerable.Range(1, 11).Select(Function(i) CStr(i)), From row As DataGridViewRow In grid.Rows Where Not row.IsNewRow Select CStr(row.Cells(0).Value))
        mail.Close()
    End Sub

    <Fact>
    Public Sub AddToMailRefusesRecipientWithoutAt()
        Dim mail As Email = Manager()
        ' A recipient without "@" gives exactly one message box with this text, and nothing is
        ' queued.
        Dim texts = Dialogs.Run(Sub() mail.AddToMail("nobody", "Subject", "Body", ""))
        Assert.Equal(New String() {"Can't add to the mailing list..." & vbCrLf & "Mail properties expected..."}, texts)
        Assert.Empty(Outbox())
        mail.Close()
    End Sub

    <Fact>
    Public Sub NewComposeEditAndDelete()
        Dim mail As Email = Manager()
        Dim grid = Dialogs.Find(Of DataGridView)(mail, "grdMail")
        Dialogs.Find(Of Button)(mail, "btnNew").PerformClick()
        ' New fills From with the sender given to MailProperties.
        Assert.Equal("office@example.com", Dialogs.Find(Of TextBox)(mail, "txtFrom").Text)
        Dialogs.Find(Of TextBox)(mail, "txtTo").Text = "ravi@example.com"
        Dialogs.Find(Of TextBox)(mail, "txtSubject").Text = "Composed"
        Dialogs.Find(Of Button)(mail, "btnCompose").PerformClick()
        mail.AddToMail("asha@example.com", "Queued", "Body", "")
        Assert.Equal(New List(Of String) From {"ravi@example.com|Composed", "asha@example.com|Queued"}, Outbox())

        ' A double-click loads the row; Compose saves the edit to that row. The grid lists rows
        ' in mail_id's text order.
        grid.CurrentCell = grid(3, Listed(mail).IndexOf("asha@example.com|Queued"))
        ' The protected OnDoubleClick is reached through Dialogs.Raise, so the form's own
        ' double-click handler loads the current row.
        Dialogs.Raise(grid, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("Queued", Dialogs.Find(Of TextBox)(mail, "txtSubject").Text)
        Dialogs.Find(Of TextBox)(mail, "txtSubject").Text = "Edited"
        ' The outbox still has two rows after this Compose, so the loaded row was updated, not
        ' added again.
        Dialogs.Find(Of Button)(mail, "btnCompose").PerformClick()
        Assert.Equal(New List(Of String) From {"ravi@example.com|Composed", "asha@example.com|Edited"}, Outbox())

        ' Delete removes only the checked row.
        grid(1, Listed(mail).IndexOf("ravi@example.com|Composed")).Value = True
        Dialogs.Find(Of Button)(mail, "btnDelete").PerformClick()
        Assert.Equal(New List(Of String) From {"asha@example.com|Edited"}, Outbox())
        ' With one row left, order no longer matters, so the grid must equal the outbox exactly.
        Assert.Equal(Outbox(), Listed(mail))
        mail.Close()
    End Sub
End Class
