' Stand-in for the COM library ADODB (Microsoft ActiveX Data Objects): Connection, Recordset and
' Command over SQLite files through Mono.Data.Sqlite.
' - "Driver={Microsoft Access Driver (*.mdb)};...;DBQ=<file>" opens <file> as an SQLite database.
' - "Provider=SQLOLEDB.1;Data Source=<host>;...;Initial Catalog=<name>" (the vendor's web database)
'   opens only when <host> is 127.0.0.1 or localhost; the SQLite file behind it is named by the
'   environment variable META_DATA_WEBDB (a full path). Statements on it that name USERMASTER,
'   USERACTIVATIONDETAILS or USERPAYMENTDETAILS (the licence tables) return no rows and change nothing.
' Dates are stored as text 'yyyy-MM-dd HH:mm:ss' in DATETIME columns. SQL runs as written, except
' that Access #date# literals and date texts compared with "=, <, >" become that form, getdate()
' becomes the local date-time and the Access words yes/no become 1/0.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.ADODB

    ' These four are classes, not Enums, so that "Imports ADODB.DataTypeEnum" etc. bring in only the
    ' constants and not System.Enum.Format, which would hide VB's Format.
    Public NotInheritable Class CursorTypeEnum
        Private Sub New()
        End Sub
        Public Const adOpenForwardOnly As Integer = 0
        Public Const adOpenStatic As Integer = 3
    End Class

    Public NotInheritable Class CursorLocationEnum
        Private Sub New()
        End Sub
        Public Const adUseClient As Integer = 3
    End Class

    Public NotInheritable Class LockTypeEnum
        Private Sub New()
        End Sub
        Public Const adLockReadOnly As Integer = 1
        Public Const adLockOptimistic As Integer = 3
    End Class

    Public NotInheritable Class DataTypeEnum
        Private Sub New()
        End Sub
        Public Const adDouble As Integer = 5
        Public Const adVarWChar As Integer = 202
    End Class

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Private Db As SqliteConnection
        Private Tx As SqliteTransaction
        Private IsWeb As Boolean

        ''' <summary>
        ''' Neither cursor-location setting is ever read here: every recordset is read fully into
        ''' memory, whatever the setting, unlike ADO, where client and server cursors differ.
        ''' </summary>
        Public Property CursorLocation As Integer = 2 ' adUseServer, ADO's default
        ''' <summary>
        ''' The timeout is stored and never used; ADO gives up a connection attempt after this many
        ''' seconds.
        ''' </summary>
        Public Property ConnectionTimeout As Integer = 15

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Sub Open(ByVal ConnectionString As String, Optional ByVal UserID As String = "",
                        Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If Db IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim parts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each item As String In ConnectionString.Split(";"c)
                Dim eq As Integer = item.IndexOf("="c)
                If eq > 0 Then parts(item.Substring(0, eq).Trim()) = item.Substring(eq + 1).Trim()
            Next
            Dim file As String
            If parts.ContainsKey("DBQ") Then
                file = parts("DBQ")
                IsWeb = False
            Else
                Dim host As String = If(parts.ContainsKey("Data Source"), parts("Data Source"), "")
                If host <> "127.0.0.1" AndAlso String.Compare(host, "localhost", True) <> 0 Then
                    Throw New InvalidOperationException("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied.")
                End If
                file = Environment.GetEnvironmentVariable("META_DATA_WEBDB")
                If String.IsNullOrEmpty(file) Then Throw New InvalidOperationException("META_DATA_WEBDB is not set.")
                IsWeb = True
            End If
            If IO.Path.DirectorySeparatorChar = "/"c Then file = file.Replace("\", "/")
            Dim c As New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
            Try
                c.Open()
                Using check As SqliteCommand = c.CreateCommand()
                    check.CommandText = "select count(*) from sqlite_master" ' fails on a damaged file
                    check.ExecuteScalar()
                End Using
            Catch
                c.Dispose()
                Throw
            End Try
            Db = c
        End Sub

        Public Sub Close()
            If Db Is Nothing Then Exit Sub
            If Tx IsNot Nothing Then Tx.Dispose()
            Tx = Nothing
            Db.Dispose()
            Db = Nothing
        End Sub

        Public Function Execute(ByVal CommandText As String) As Recordset
            Return Run(CommandText, Nothing)
        End Function

        Public Sub BeginTrans()
            If Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Tx = Db.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If Tx Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
            Tx.Commit()
            Tx = Nothing
        End Sub

        Public Sub RollbackTrans()
            If Tx Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
            Tx.Rollback()
            Tx = Nothing
        End Sub

        ' Runs one statement; returns the rows read into memory, or Nothing when it yields no columns.
        Friend Function Run(ByVal sql As String, ByVal params As Parameters) As Recordset
            If Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            If IsWeb AndAlso Regex.IsMatch(sql, "\b(USERMASTER|USERACTIVATIONDETAILS|USERPAYMENTDETAILS)\b", RegexOptions.IgnoreCase) Then
                Return New Recordset(New List(Of String), New List(Of Object()))
            End If
            Using cmd As SqliteCommand = Db.CreateCommand()
                cmd.CommandText = Translate(sql)
                cmd.Transaction = Tx
                If params IsNot Nothing Then
                    For Each p As Parameter In params.Items
                        ' Only Value is bound, by position; the parameter's name, type, size and
                        ' direction are ignored here, whereas ADO converts to and checks the
                        ' declared type and size.
                        cmd.Parameters.Add(New SqliteParameter With {.Value = If(p.Value, DBNull.Value)})
                    Next
                End If
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    ' A statement without columns returns Nothing here; ADO's Execute returns a
                    ' closed Recordset object instead.
                    If r.FieldCount = 0 Then Return Nothing
                    Dim names As New List(Of String)
                    For i As Integer = 0 To r.FieldCount - 1
                        names.Add(r.GetName(i))
                    Next
                    Dim rows As New List(Of Object())
                    While r.Read()
                        Dim values(r.FieldCount - 1) As Object
                        r.GetValues(values)
                        rows.Add(values)
                    End While
                    Return New Recordset(names, rows)
                End Using
            End Using
        End Function

        Private Const IsoDate As String = "yyyy-MM-dd HH:mm:ss"
        Private Shared ReadOnly SqlPieces As New Regex(
            "(?<op>[=<>]\s*)?'(?<s>(?:[^']|'')*)'|#(?<d>[^#]*)#|\bgetdate\s*\(\s*\)|(?<![\[.\w])(?<b>yes|no)(?![\]\w])",
            RegexOptions.IgnoreCase)
        Private Shared ReadOnly DateText As New Regex(
            "^\s*(\d{1,2}-[A-Za-z]{3}-\d{4}|\d{1,2}/\d{1,2}/\d{4}|\d{4}-\d{1,2}-\d{1,2})(\s+\d{1,2}:\d{2}(:\d{2})?)?\s*$")

        ' Translates the Access / SQL Server forms SQLite lacks; text inside quotes is left alone
        ' unless it is a date compared with "=, <, >, <=, >=, <>".
        Private Shared Function Translate(ByVal sql As String) As String
            Return SqlPieces.Replace(sql,
                Function(m As Match) As String
                    If m.Groups("s").Success Then
                        If m.Groups("op").Success AndAlso DateText.IsMatch(m.Groups("s").Value) Then
                            Return m.Groups("op").Value & "'" & ToIso(m.Groups("s").Value) & "'"
                        End If
                        Return m.Value
                    ElseIf m.Groups("d").Success Then
                        Return "'" & ToIso(m.Groups("d").Value) & "'"
                    ElseIf m.Groups("b").Success Then
                        Return If(m.Groups("b").Value.ToLowerInvariant() = "yes", "1", "0")
                    Else
                        Return "datetime('now','localtime')"
                    End If
                End Function)
        End Function

        ' Access reads #12/15/2026# as month/day/year; the invariant culture does the same.
        Private Shared Function ToIso(ByVal text As String) As String
            Return DateTime.Parse(text.Trim(), CultureInfo.InvariantCulture).ToString(IsoDate, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class Field
        Private ReadOnly FieldValue As Object
        Friend Sub New(ByVal value As Object)
            FieldValue = value
        End Sub
        ''' <summary>
        ''' Value is read-only in this stub; in ADO a field's Value can be assigned on an updatable
        ''' recordset.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return FieldValue
            End Get
        End Property
    End Class

    ' Client cursor: all rows are read into memory when the recordset is opened.
    Public Class Recordset
        Private Names As List(Of String)
        Private Rows As List(Of Object())
        Private Pos As Integer

        Public Property CursorLocation As Integer = 2 ' adUseServer, ADO's default

        Public Sub New()
        End Sub

        Friend Sub New(ByVal names As List(Of String), ByVal rows As List(Of Object()))
            Me.Names = names
            Me.Rows = rows
        End Sub

        Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Object = Nothing,
                        Optional ByVal CursorType As Integer = -1, Optional ByVal LockType As Integer = -1,
                        Optional ByVal Options As Integer = -1)
            If Rows IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim result As Recordset
            If TypeOf Source Is Command Then
                Dim cmd As Command = DirectCast(Source, Command)
                result = cmd.ActiveConnection.Run(cmd.CommandText, cmd.Parameters)
            Else
                result = DirectCast(ActiveConnection, Connection).Run(CStr(Source), Nothing)
            End If
            If result Is Nothing Then result = New Recordset(New List(Of String), New List(Of Object()))
            Names = result.Names
            Rows = result.Rows
            Pos = 0
        End Sub

        Public Sub Close()
            Rows = Nothing
            Names = Nothing
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                If Rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return Pos >= Rows.Count
            End Get
        End Property

        Public Sub MoveFirst()
            If EOF AndAlso Rows.Count = 0 Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Pos = 0
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Pos += 1
        End Sub

        Public ReadOnly Property Fields(ByVal Index As Object) As Field
            Get
                If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = Names.FindIndex(Function(n) String.Compare(n, CStr(Index), True) = 0)
                    If i < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Else
                    i = CInt(Index)
                End If
                ' Fields is only an indexer here, with no Count or For Each as on ADO's Fields
                ' collection.
                Return New Field(Rows(Pos)(i))
            End Get
        End Property
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As Integer
        Public Property Direction As ParameterDirectionEnum
        Public Property Size As Integer
        Public Property Value As Object
    End Class

    Public Class Parameters
        Friend ReadOnly Items As New List(Of Parameter)
        Public Sub Append(ByVal Item As Parameter)
            Items.Add(Item)
        End Sub
    End Class

    ' "?" placeholders in CommandText are bound to the appended parameters in order.
    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As Integer = 0,
                                        Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput,
                                        Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        Public Function Execute() As Recordset
            Return ActiveConnection.Run(CommandText, Parameters)
        End Function
    End Class

End Namespace
