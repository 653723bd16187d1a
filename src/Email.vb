Imports ADODB

Public Class Email

    Inherits Form

    Private Const Ptitle As String = "Mail Manager 1.0"

    ''' <summary>
    ''' Single shared ADO connection: CheckDatabase opens it against the mail database, MailCommand
    ''' and every recordset in the form use it, and FormClosing closes and releases it.
    ''' </summary>
    Dim cnMail As Connection = New ADODB.Connection
    Dim ProjectName As String
    ''' <summary>
    ''' Reused row buffer: AddtoGrid fills indexes 0 to 11 (id, delete check, from, to, subject,
    ''' message, attachment, status, server, port, user, password) before each Rows.Add, so the
    ''' grid's column order must match this layout.
    ''' </summary>
    Dim colArray(12) As String
    ''' <summary>
    ''' Set by Send and Delete and cleared by Stop; the send loop checks it after each message, so
    ''' Stop takes effect between messages, not in the middle of one.
    ''' </summary>
    Dim blnStart As Boolean
    Dim lstrFrom As String
    Dim lstrServer As String
    ''' <summary>
    ''' SMTP settings from MailProperties; they are copied onto each outbox row when it is queued,
    ''' and SendMail later reads them back from the row, not from these fields.
    ''' </summary>
    Dim llngPort As Long = 25
    Dim lstrUser As String
    Dim lstrPassword As String
    ''' <summary>
    ''' Set from Declaration.fun.IsCurrentSystem(MySQLServer); CheckDatabase creates the mail
    ''' database only when this is True.
    ''' </summary>
    Dim isServer As Boolean
    ''' <summary>
    ''' Guard checked by every button; it stays False until CheckDatabase finds or creates the mail
    ''' database.
    ''' </summary>
    Dim isDBFound As Boolean
    ''' <summary>
    ''' Admin connection defaults; MySQLProperties replaces any of them when given a non-blank
    ''' value.
    ''' </summary>
    Dim MySQLServer As String = "localhost"
    Dim MySQLPort As String = "3306"
    Dim MySQLUser As String = "root"
    ' The passwords come from the host program's settings (appSettings in its .config file).
    Dim MySQLPassword As String = Configuration.ConfigurationManager.AppSettings("MySQLPassword")
    Dim MailDBPassword As String = Configuration.ConfigurationManager.AppSettings("MailDBPassword")

    ''' <summary>
    ''' Builds a command on cnMail whose ? placeholders are bound, in order, to pValues as varchar
    ''' input parameters. Each parameter's size is the value's length but at least 1, so an empty
    ''' string still gets size 1, and &amp; "" turns Nothing into an empty string. Numeric ids,
    ''' status and port are concatenated into pSql by the callers rather than passed here.
    ''' </summary>
    Private Function MailCommand(ByVal pSql As String, ByVal ParamArray pValues() As String) As ADODB.Command
        Dim cmdMail As New ADODB.Command()
        Dim x As Integer
        cmdMail.ActiveConnection = cnMail
        cmdMail.CommandText = pSql
        For x = 0 To pValues.Length - 1
            cmdMail.Parameters.Append(cmdMail.CreateParameter("", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(pValues(x))), pValues(x) & ""))
        Next
        Return cmdMail
    End Function

    ''' <summary>
    ''' Sends the one pending (status 0) outbox row with this id for the current project, using the
    ''' server, port and credentials stored on that row. It returns True only after smtp.Send
    ''' completes; a missing row gives False silently, and any exception shows a message box and
    ''' gives False.
    ''' </summary>
    Private Function SendMail(ByVal pID As Long) As Boolean
        Dim RsCode As New Recordset()
        Dim x As Integer
        Dim Mail2List() As String
        Dim mailList As String
        Try

            ' The Command is passed as the source with no connection argument, so the recordset
            ' runs on the command's own connection.
            RsCode.Open(MailCommand("select * from outbox where project_name=? and mail_status=0 and mail_id=" & pID, ProjectName), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If Not RsCode.EOF Then   'Sending one record at a time
                lblFromTo.Text = "From " & Trim(RsCode.Fields("mail_from").Value) & " to " & Trim(RsCode.Fields("mail_to").Value)
                ' DoEvents between steps keeps the form repainting and lets a Stop click be
                ' handled while a long send is in progress.
                Application.DoEvents()

                Dim mail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage()
                mail.From = New System.Net.Mail.MailAddress(Trim(RsCode.Fields("mail_from").Value))

                'Creating Multiple To Address

                mailList = Trim(RsCode.Fields("mail_to").Value) & ","
                Mail2List = Split(mailList, ",")
                For x = 0 To Mail2List.Length - 1
                    If Not Trim(Mail2List(x)) = "" Then
                        mail.To.Add(New System.Net.Mail.MailAddress(Trim(Mail2List(x))))
                    End If
                Next
                mail.Subject = Trim(RsCode.Fields("mail_subject").Value)
                mail.Body = Trim(RsCode.Fields("mail_message").Value)
                Application.DoEvents()
                ' Attachment paths are stored with "$" in place of "\" and are turned back here;
                ' if the file does not exist the message is still sent, just without an
                ' attachment.
                If System.IO.File.Exists(Trim(Replace(RsCode.Fields("mail_attachement").Value, "$", "\"))) Then
                    Dim attachment As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(Trim(Replace(RsCode.Fields("mail_attachement").Value, "$", "\")))
                    mail.Attachments.Add(attachment)
                End If
                Application.DoEvents()

                ' The port is passed as trimmed text and converted implicitly by Visual Basic to
                ' the integer SmtpClient expects.
                Dim smtp As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient(Trim(RsCode.Fields("mail_server").Value), Trim(RsCode.Fields("mail_port").Value))
                Application.DoEvents()
                Dim SMTPUserInfo As System.Net.NetworkCredential = New System.Net.NetworkCredential(Trim(RsCode.Fields("mail_user").Value), Trim(RsCode.Fields("mail_password").Value))
                smtp.UseDefaultCredentials = False
                smtp.Credentials = SMTPUserInfo
                smtp.Send(mail)
                ' Disposing the message closes its attachment files.
                mail.Dispose()
                smtp.Dispose()
                Application.DoEvents()
                ' Only reached once Send has returned; btnSend_Click deletes the row when this is
                ' True.
                SendMail = True

            End If
            RsCode.Close()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, Ptitle)
            SendMail = False
        Finally
            ' Covers the case where an exception skipped the RsCode.Close above.
            If RsCode.State = ADODB.ObjectStateEnum.adStateOpen Then RsCode.Close()
            RsCode = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Overrides the admin connection settings, and blank arguments keep the current values. Call
    ''' it before MailProperties, because MailProperties is what runs CheckDatabase with these
    ''' values.
    ''' </summary>
    Sub MySQLProperties(ByVal pServer As String, ByVal pUser As String, ByVal pPassword As String, ByVal pPort As String)
        If Not Trim(pServer) = "" Then MySQLServer = pServer
        If Not Trim(pPort) = "" Then MySQLPort = pPort
        If Not Trim(pUser) = "" Then MySQLUser = pUser
        If Not Trim(pPassword) = "" Then MySQLPassword = pPassword
        isServer = Declaration.fun.IsCurrentSystem(MySQLServer)
    End Sub
    ''' <summary>
    ''' Stores the project and SMTP settings used for newly queued rows, then connects
    ''' (CheckDatabase) and loads every row of the project into the grid. Val gives 0 for a
    ''' non-numeric port, which later blocks queuing, since queuing needs a port above 0.
    ''' </summary>
    Sub MailProperties(ByVal pProjectName As String, ByVal pFrom As String, ByVal pServer As String, ByVal pUser As String, ByVal pPassword As String, Optional ByVal pPort As String = "25")
        lstrFrom = Trim(pFrom)
        lstrServer = Trim(pServer)
        llngPort = Val(pPort)
        lstrUser = Trim(pUser)
        lstrPassword = Trim(pPassword)
        ProjectName = Trim(pProjectName)
        CheckDatabase()
        AddtoGrid(0)
    End Sub

    ''' <summary>
    ''' Queues one message for the current project from calling code. The new id is the largest
    ''' mail_id in the whole table (all projects) plus one, or 1 when the table is empty and max
    ''' returns NULL. Everything is bound as a parameter except the id, status 0 and port. Nothing
    ''' happens while the database isn't found.
    ''' </summary>
    Sub AddToMail(ByVal pTo As String, ByVal pSubject As String, ByVal pMessage As String, ByVal pAttachement As String)
        Dim RsCode As New Recordset()
        Dim lngMax As Long
        Try
            If isDBFound Then
                RsCode.Open("select max(mail_id)+1 as MaxNo from outbox", cnMail, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' Reloads the whole grid before the insert; once the row is added,
                ' AddtoGrid(lngMax) appends just that row instead of reloading again.
                AddtoGrid(0)
                lngMax = 1
                If Not RsCode.EOF Then
                    If Not IsDBNull(RsCode.Fields("MaxNo").Value) Then
                        lngMax = RsCode.Fields("MaxNo").Value
                    End If
                End If
                RsCode.Close()

                ' Backslashes are stored as "$"; SendMail, AddtoGrid and LoadData turn them back
                ' into "\".
                pAttachement = Replace(pAttachement, "\", "$")
                ' Sender and recipient only need an "@"; server, user and password must be
                ' non-blank and the port above 0. If any check fails nothing is inserted and the
                ' user is told.
                If CheckMailValid(lstrFrom) And CheckMailValid(pTo) And Not Trim(lstrServer) = "" And llngPort > 0 And Not Trim(lstrUser) = "" And Not Trim(lstrPassword) = "" Then
                    MailCommand("insert into outbox(mail_id,mail_from,mail_to,mail_subject,mail_message,mail_attachement,mail_status,mail_server,mail_port,mail_user,mail_password,project_name) values(" & lngMax & ",?,?,?,?,?," & 0 & ",?," & Val(llngPort) & ",?,?,?)", Trim(lstrFrom), Trim(pTo), Trim(pSubject), Trim(pMessage), Trim(pAttachement), Trim(lstrServer), Trim(lstrUser), Trim(lstrPassword), ProjectName).Execute()
                    AddtoGrid(lngMax)
                Else
                    MsgBox("Can't add to the mailing list..." & vbCrLf & "Mail properties expected...", MsgBoxStyle.Information, Ptitle)
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, Ptitle)
        Finally
            RsCode = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Fills the grid from outbox. With 0 it clears the grid and loads every row of the project in
    ''' id order; with a nonzero id it appends only that row without clearing. Does nothing while
    ''' the database isn't found.
    ''' </summary>
    Private Sub AddtoGrid(ByVal pMaxNo As Long)
        Dim RsCode As New Recordset()
        Try
            If isDBFound Then
                If pMaxNo = 0 Then
                    RsCode.Open(MailCommand("select * from outbox where project_name=? order by mail_id", ProjectName), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    grdMail.Rows.Clear()
                Else
                    RsCode.Open(MailCommand("select * from outbox where project_name=? and mail_id=" & pMaxNo, ProjectName), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                End If
                Do While Not RsCode.EOF
                    colArray(0) = Trim(RsCode.Fields("mail_id").Value)
                    ' The delete check box starts unchecked for each loaded row.
                    colArray(1) = False
                    colArray(2) = Trim(RsCode.Fields("mail_from").Value)
                    colArray(3) = Trim(RsCode.Fields("mail_to").Value)
                    colArray(4) = Trim(RsCode.Fields("mail_subject").Value)
                    colArray(5) = Trim(RsCode.Fields("mail_message").Value)
                    colArray(6) = Trim(Replace(RsCode.Fields("mail_attachement").Value, "$", "\"))
                    ' 0 means pending; any other status value is shown as Sent.
                    If RsCode.Fields("mail_status").Value = 0 Then
                        colArray(7) = "Pending"
                    Else
                        colArray(7) = "Sent"
                    End If
                    colArray(8) = Trim(RsCode.Fields("mail_server").Value)
                    colArray(9) = RsCode.Fields("mail_port").Value
                    colArray(10) = Trim(RsCode.Fields("mail_user").Value)
                    colArray(11) = Trim(RsCode.Fields("mail_password").Value)
                    grdMail.Rows.Add(colArray)
                    RsCode.MoveNext()
                Loop
                RsCode.Close()
                grdMail.Focus()
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, Ptitle)
        Finally
            If RsCode.State = ADODB.ObjectStateEnum.adStateOpen Then RsCode.Close()
            RsCode = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Connects as the admin user, lists the databases and looks for one named mail in any letter
    ''' case. If it is missing and isServer is True, it creates the database, grants the liame user
    ''' rights on it with MailDBPassword and creates the outbox table. When the database exists,
    ''' cnMail is reopened as liame with mail as the default database, which the unqualified outbox
    ''' name in every later query relies on.
    ''' </summary>
    Sub CheckDatabase()
        Dim RsCode As New Recordset()
        Try
            ' Closing first lets MailProperties call this again with new settings.
            If cnMail.State = ADODB.ObjectStateEnum.adStateOpen Then
                cnMail.Close()
            End If
            ' Reset before connecting, so a failed connection or listing leaves the form blocked
            ' and shows the error.
            isDBFound = False
            cnMail.Open("DRIVER={MySQL ODBC 5.1 Driver};user=" & MySQLUser & ";password=" & MySQLPassword & ";server=" & MySQLServer & ";option=20499;port=" & MySQLPort)
            RsCode.Open("show databases", cnMail, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Do While Not RsCode.EOF
                ' Skips NULL names so UCase never gets a DBNull.
                If Not IsDBNull(RsCode.Fields("Database").Value) Then
                    If UCase(RsCode.Fields("Database").Value) = "MAIL" Then
                        isDBFound = True
                        Exit Do
                    End If
                End If
                RsCode.MoveNext()
            Loop
            RsCode.Close()
            cnMail.Close()
            ' On a machine where isServer is False nothing is created, and the buttons then report
            ' that the database is missing.
            If isDBFound = False Then
                If isServer = True Then
                    'Creating table in MySQL for first time
                    cnMail.Open("DRIVER={MySQL ODBC 5.1 Driver};user=" & MySQLUser & ";password=" & MySQLPassword & ";server=" & MySQLServer & ";option=20499;port=" & MySQLPort)
                    cnMail.Execute("CREATE DATABASE mail")
                    ' The password is bound as a parameter, not concatenated into the statement.
                    MailCommand("grant all Privileges on mail.* to 'liame' identified by ?", MailDBPassword).Execute()
                    ' The table is qualified as mail.outbox because this admin connection has no
                    ' default database.
                    cnMail.Execute("CREATE TABLE IF NOT EXISTS mail.`outbox`(mail_id bigint,mail_from char(100),mail_to char(250),mail_subject char(250),mail_message text(3000),mail_attachement char(250),mail_status int,mail_server char(100),mail_port int,mail_user char(100),mail_password char(100),project_name char(100),category char(100)) ENGINE=InnoDB;")
                    cnMail.Close()
                    isDBFound = True
                End If
            End If
            ' Opened only when the database exists, so on failure cnMail stays closed.
            If isDBFound Then cnMail.Open("DRIVER={MySQL ODBC 5.1 Driver};SERVER=" & MySQLServer & ";DATABASE=mail;UID=liame;PWD=" & MailDBPassword & ";OPTION=3;port=" & MySQLPort)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, Ptitle)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only looks for an "@" anywhere in the text, so "a@" passes while "" and Nothing fail,
    ''' because InStr returns 0 for them.
    ''' </summary>
    Private Function CheckMailValid(ByVal pMail As String) As Boolean
        If InStr(pMail, "@") > 0 Then
            CheckMailValid = True
        Else
            CheckMailValid = False
        End If
    End Function
    ''' <summary>
    ''' Walks the grid rows from top to bottom, sending each by id and deleting its outbox row once
    ''' it is sent; rows that fail to send stay queued. Stop is noticed after the current message
    ''' finishes, and the grid is reloaded at the end.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim blnSend As Boolean
        Dim x As Integer
        If isDBFound = False Then
            MsgBox("Mail database not found..." & vbCrLf & "Please initialize first time from server machine...", MsgBoxStyle.Information, Ptitle)
            Me.Close()
        Else
            btnStop.Visible = True
            btnSend.Visible = False
            blnStart = True
            ' The bar follows the loop index, so 5 rows give Maximum 4 and values 0 to 4.
            pbar.Maximum = grdMail.Rows.Count - 1
            pbar.Value = 0
            For x = 0 To grdMail.Rows.Count - 1
                pbar.Value = x
                Application.DoEvents()
                ' Column 0 holds mail_id as text; Val turns it back into a number.
                blnSend = SendMail(Val(grdMail.Item(0, x).Value))
                If blnSend Then
                    ' A sent message is removed from outbox rather than marked with a new status.
                    MailCommand("delete from outbox where project_name=? and mail_id=" & Val(grdMail.Item(0, x).Value), ProjectName).Execute()
                End If
                If Not blnStart Then
                    Exit For
                End If
            Next
            pbar.Value = 0
            lblFromTo.Text = ""
            btnStop.Visible = False
            btnSend.Visible = True
            AddtoGrid(0)
        End If
    End Sub

    ''' <summary>
    ''' Only clears the flag; btnSend_Click's loop sees it through DoEvents once the current
    ''' SendMail returns.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If isDBFound = False Then
            MsgBox("Mail database not found..." & vbCrLf & "Please initialize first time from server machine...", MsgBoxStyle.Information, Ptitle)
            Me.Close()
        Else
            blnStart = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes, within the current project, every row whose delete check box in column 1 is ticked,
    ''' one DELETE by id per row, then reloads the grid. The bar's Maximum is the full row count
    ''' because it is incremented before each row is handled.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If isDBFound = False Then
            MsgBox("Mail database not found..." & vbCrLf & "Please initialize first time from server machine...", MsgBoxStyle.Information, Ptitle)
            Me.Close()
        Else
            lblFromTo.Text = "Deleting...."
            blnStart = True
            pbar.Maximum = grdMail.Rows.Count
            pbar.Value = 0
            For Each drow As DataGridViewRow In grdMail.Rows
                pbar.Value += 1
                Dim chkdeletecell As DataGridViewCheckBoxCell = TryCast(drow.Cells(1), DataGridViewCheckBoxCell)

                If chkdeletecell.Value = True Then


                    ' The value is also cast to Boolean before the row is deleted.
                    If chkdeletecell IsNot Nothing AndAlso chkdeletecell.Value IsNot Nothing AndAlso DirectCast(chkdeletecell.Value, Boolean) Then
                        MailCommand("delete from outbox where project_name=? and mail_id=" & Val(grdMail.Item(0, chkdeletecell.RowIndex).Value), ProjectName).Execute()
                    End If
                End If
            Next
            pbar.Value = 0
            lblFromTo.Text = ""
            AddtoGrid(0)
        End If
    End Sub

    Private Sub Email_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    ''' <summary>
    ''' Releases the shared connection when the form closes, whichever button closed it.
    ''' </summary>
    Private Sub Email_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If cnMail.State = ADODB.ObjectStateEnum.adStateOpen Then
            cnMail.Close()
        End If
        cnMail = Nothing
    End Sub

    ''' <summary>
    ''' Opens the selected row in the compose panel so it can be edited.
    ''' </summary>
    Private Sub grdMail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMail.DoubleClick
        LoadData(grdMail.Item(0, grdMail.CurrentCell.RowIndex).Value)
    End Sub

    ''' <summary>
    ''' Moving focus to the grid or to a button hides the compose panel without clearing it.
    ''' </summary>
    Private Sub grdMail_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMail.Enter, btnExit.Enter, btnDelete.Enter, btnSend.Enter, btnStop.Enter
        Panel1.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the compose panel with the sender set to the address given in MailProperties.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        If isDBFound = False Then
            MsgBox("Mail database not found..." & vbCrLf & "Please initialize first time from server machine...", MsgBoxStyle.Information, Ptitle)
            Me.Close()
        Else
            txtFrom.Text = lstrFrom
            Panel1.Visible = True
            txtTo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Panel1.Tag holds the id of the row being edited (set by LoadData), and Val of a blank Tag is
    ''' 0. The fields are cleared only when an existing row was being edited, so a new draft keeps
    ''' its text.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        If Not Val(Panel1.Tag) = 0 Then
            Panel1.Tag = ""
            txtTo.Clear()
            txtSubject.Clear()
            txtMessage.Clear()
            txtAttachement.Clear()
        End If
        Panel1.Visible = False
        grdMail.Focus()
    End Sub

    ''' <summary>
    ''' Saves the compose panel. With Tag 0 it inserts a new row with id max plus one (or 1);
    ''' otherwise it updates row Tag and sets its status back to 0, so it is pending again. Server,
    ''' port and credentials come from the form's fields, not the panel. Then it clears the panel,
    ''' keeping the From box, and reloads the grid.
    ''' </summary>
    Private Sub btnCompose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompose.Click
        Dim RsCode As New Recordset()
        Dim lngMax As Long = 1
        Try
            If CheckMailValid(txtFrom.Text) And CheckMailValid(txtTo.Text) And Not Trim(lstrServer) = "" And llngPort > 0 And Not Trim(lstrUser) = "" And Not Trim(lstrPassword) = "" Then
                If Val(Panel1.Tag) = 0 Then
                    RsCode.Open("select max(mail_id)+1 as MaxNo from outbox", cnMail, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    If Not RsCode.EOF Then
                        If Not IsDBNull(RsCode.Fields("MaxNo").Value) Then
                            lngMax = RsCode.Fields("MaxNo").Value
                        End If
                    End If
                    RsCode.Close()
                    MailCommand("insert into outbox(mail_id,mail_from,mail_to,mail_subject,mail_message,mail_attachement,mail_status,mail_server,mail_port,mail_user,mail_password,project_name) values(" & lngMax & ",?,?,?,?,?," & 0 & ",?," & Val(llngPort) & ",?,?,?)", Trim(txtFrom.Text), Trim(txtTo.Text), Trim(txtSubject.Text), Trim(txtMessage.Text), Trim(Replace(txtAttachement.Text, "\", "$")), Trim(lstrServer), Trim(lstrUser), Trim(lstrPassword), ProjectName).Execute()
                Else
                    ' The update filters only by mail_id and also writes project_name, so the
                    ' edited row ends up under the current project.
                    MailCommand("update outbox set mail_from=?,mail_to=?,mail_subject=?,mail_message=?,mail_attachement=?,mail_status=0" & ",mail_server=?,mail_port=" & llngPort & "" & ",mail_user=?,mail_password=?,project_name=? where mail_id=" & Val(Panel1.Tag), Trim(txtFrom.Text), Trim(txtTo.Text), Trim(txtSubject.Text), Trim(txtMessage.Text), Trim(Replace(txtAttachement.Text, "\", "$")), lstrServer, lstrUser, lstrPassword, ProjectName).Execute()
                End If
                Panel1.Tag = ""
                txtTo.Clear()
                txtSubject.Clear()
                txtMessage.Clear()
                txtAttachement.Clear()
                AddtoGrid(0)
            Else
                MsgBox("Can't add to the mailing list..." & vbCrLf & "Mail properties expected...", MsgBoxStyle.Information, Ptitle)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, Ptitle)
        Finally
            RsCode = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Loads one row of the current project into the compose panel and keeps its id in Panel1.Tag,
    ''' so btnCompose_Click updates that row instead of inserting. If no row matches, the panel
    ''' opens with whatever it already held.
    ''' </summary>
    Private Sub LoadData(ByVal pId As Long)
        Dim RsCode As New Recordset()
        Try
            RsCode.Open(MailCommand("select * from outbox where project_name=? and mail_id=" & pId, ProjectName), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If Not RsCode.EOF Then

                Panel1.Tag = Trim(RsCode.Fields("mail_id").Value)
                txtFrom.Text = Trim(RsCode.Fields("mail_from").Value)
                txtTo.Text = Trim(RsCode.Fields("mail_to").Value)
                txtSubject.Text = Trim(RsCode.Fields("mail_subject").Value)
                txtMessage.Text = Trim(RsCode.Fields("mail_message").Value)
                txtAttachement.Text = Trim(Replace(RsCode.Fields("mail_attachement").Value, "$", "\"))


            End If
            RsCode.Close()
            Panel1.Visible = True
            txtTo.Focus()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, Ptitle)
        Finally
            RsCode = Nothing
        End Try
    End Sub

    Private Sub btnAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttach.Click
        ' Cleared first so the dialog doesn't start with the last choice; the chosen path arrives
        ' through FileOk.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' FileOk fires only when a file is confirmed, so cancelling leaves the text box as it was.
        txtAttachement.Text = OpenFileDialog1.FileName
    End Sub
End Class
