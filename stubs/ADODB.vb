' Stand-in for ADODB (ActiveX Data Objects), which needs COM. Only what the mail manager calls:
' it hands on to a MySQL or MariaDB server through MySqlConnector, taking the server, port,
' user, password and database from the ODBC-style connection string.
Imports MySqlConnector

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenDynamic = 2
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockOptimistic = 3
    End Enum

    Public Enum DataTypeEnum
        adVarChar = 200
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Class Connection
        Friend Db As MySqlConnection

        ''' <summary>
        ''' Only server, port, user or uid, password or pwd, and database are read. Any other key,
        ''' such as a driver name, is ignored here, whereas ADO hands the whole string to its
        ''' provider.
        ''' </summary>
        Public Sub Open(ByVal ConnectionString As String)
            Dim builder As New MySqlConnectionStringBuilder()
            For Each part As String In Split(ConnectionString, ";")
                Dim pos As Integer = InStr(part, "=")
                If pos > 0 Then
                    Dim value As String = Mid(part, pos + 1)
                    Select Case LCase(Trim(Left(part, pos - 1)))
                        Case "server" : builder.Server = value
                        Case "port" : builder.Port = CUInt(value)
                        Case "user", "uid" : builder.UserID = value
                        Case "password", "pwd" : builder.Password = value
                        Case "database" : builder.Database = value
                    End Select
                End If
            Next
            Db = New MySqlConnection(builder.ConnectionString)
            Db.Open()
        End Sub

        Public Sub Execute(ByVal CommandText As String)
            Using cmd As New MySqlCommand(CommandText, Db)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            Db.Close()
            Db = Nothing
        End Sub

        Public ReadOnly Property State() As ObjectStateEnum
            Get
                If Db Is Nothing Then Return ObjectStateEnum.adStateClosed
                Return ObjectStateEnum.adStateOpen
            End Get
        End Property
    End Class

    Public Class Parameter
        Friend Value As String

        Friend Sub New(ByVal Value As String)
            Me.Value = Value
        End Sub
    End Class

    Public Class Parameters
        Friend Items As New List(Of Parameter)

        Public Sub Append(ByVal Item As Parameter)
            Items.Add(Item)
        End Sub
    End Class

    ' Its text holds ? for each appended parameter, in order.
    Public Class Command
        Public Property ActiveConnection() As Connection
        Public Property CommandText() As String
        Public ReadOnly Property Parameters() As New Parameters

        ''' <summary>
        ''' Name, Type, Direction and Size are dropped and only Value is kept, sent as an unnamed
        ''' positional parameter. ADO's Parameter, unlike this one, keeps all of them.
        ''' </summary>
        Public Function CreateParameter(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Direction As ParameterDirectionEnum, ByVal Size As Integer, ByVal Value As String) As Parameter
            Return New Parameter(Value)
        End Function

        Friend Function ToMySql() As MySqlCommand
            Dim cmd As New MySqlCommand(CommandText, ActiveConnection.Db)
            For Each item As Parameter In Parameters.Items
                cmd.Parameters.Add(New MySqlParameter() With {.Value = item.Value})
            Next
            Return cmd
        End Function

        Public Sub Execute()
            Using cmd As MySqlCommand = ToMySql()
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class Field
        Private mValue As Object

        Friend Sub New(ByVal Value As Object)
            mValue = Value
        End Sub

        Public ReadOnly Property Value() As Object
            Get
                Return mValue
            End Get
        End Property
    End Class

    ' Reads every row when opened and walks them with MoveNext.
    Public Class Recordset
        Private mRows As DataTable
        Private mPosition As Integer

        ''' <summary>
        ''' CursorType and LockType are ignored here. The rows are copied in at once and can't be
        ''' updated through the recordset, unlike ADO.
        ''' </summary>
        Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Connection = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified)
            Dim cmd As MySqlCommand
            If TypeOf Source Is Command Then
                cmd = CType(Source, Command).ToMySql()
            Else
                cmd = New MySqlCommand(CStr(Source), ActiveConnection.Db)
            End If
            Using cmd
                Using reader As MySqlDataReader = cmd.ExecuteReader()
                    mRows = New DataTable()
                    mRows.Load(reader)
                End Using
            End Using
            mPosition = 0
        End Sub

        Public ReadOnly Property EOF() As Boolean
            Get
                Return mPosition >= mRows.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields(ByVal Name As String) As Field
            Get
                Return New Field(mRows.Rows(mPosition)(Name))
            End Get
        End Property

        Public Sub MoveNext()
            mPosition += 1
        End Sub

        Public Sub Close()
            mRows = Nothing
        End Sub

        Public ReadOnly Property State() As ObjectStateEnum
            Get
                If mRows Is Nothing Then Return ObjectStateEnum.adStateClosed
                Return ObjectStateEnum.adStateOpen
            End Get
        End Property
    End Class
End Namespace
