' Stand-in for OLE DB and its Microsoft.Jet.OLEDB.4.0 provider, which Mono lacks: the classes and
' members that Form1 calls, behaving as Jet does for them, with the work handed on to SQLite through
' Mono.Data.Sqlite. The connection string's Data Source is a SQLite database file.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

	Public Class OleDbConnection
		Public Property ConnectionString As String
		Friend Sqlite As SqliteConnection

		Public Sub Open()
			Dim settings As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
			' As Jet, a Data Source that does not exist is an error, not a new empty file.
			Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {
				.DataSource = CStr(settings("Data Source")), .FailIfMissing = True}.ConnectionString)
			Sqlite.Open()
		End Sub

		Public Sub Close()
			If Sqlite IsNot Nothing Then Sqlite.Close()
		End Sub
	End Class

	Public Class OleDbParameterCollection
		Friend ReadOnly Values As New List(Of Object)

		' ? markers take the values by position, in the order they were added; names are not used.
		Public Sub AddWithValue(parameterName As String, value As Object)
			Values.Add(value)
		End Sub
	End Class

	Public Class OleDbCommand
		Public Property Connection As OleDbConnection
		Public Property CommandText As String
		Public ReadOnly Property Parameters As New OleDbParameterCollection()

		' Jet SQL that SQLite refuses: ISNULL(x), and table-qualified columns left of "=" in
		' UPDATE … SET.
		Private Function SqliteCommand() As SqliteCommand
			Dim sql = Regex.Replace(CommandText, "\bISNULL\(([^()]*)\)", "($1 IS NULL)", RegexOptions.IgnoreCase)
			Dim update = Regex.Match(sql, "^(\s*UPDATE\s+\S+\s+SET\s)(.*?)(\sWHERE\s.*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			If update.Success Then
				sql = update.Groups(1).Value & Regex.Replace(update.Groups(2).Value, "[^\s,=]+\.(?=[^\s,=.]+\s*=)", "") & update.Groups(3).Value
			End If
			Dim command As New SqliteCommand(sql, Connection.Sqlite)
			For Each value In Parameters.Values
				command.Parameters.Add(New SqliteParameter With {.Value = value})
			Next
			Return command
		End Function

		Public Function ExecuteReader() As OleDbDataReader
			Return New OleDbDataReader(SqliteCommand().ExecuteReader())
		End Function

		Public Function ExecuteNonQuery() As Integer
			Return SqliteCommand().ExecuteNonQuery()
		End Function
	End Class

	Public Class OleDbDataReader
		Private ReadOnly Names As New List(Of String)
		Private ReadOnly Rows As New List(Of Object())
		Private Row As Integer = -1

		' Jet lets another connection write while this reader is open; SQLite keeps the file locked
		' while rows are left to read, so the rows are all read here and the SQLite reader closed.
		Friend Sub New(reader As SqliteDataReader)
			For i = 0 To reader.FieldCount - 1
				Names.Add(reader.GetName(i))
			Next
			While reader.Read()
				Dim values(reader.FieldCount - 1) As Object
				reader.GetValues(values)
				Rows.Add(values)
			End While
			reader.Close()
		End Sub

		Public ReadOnly Property HasRows As Boolean
			Get
				Return Rows.Count > 0
			End Get
		End Property

		Public Function Read() As Boolean
			Row += 1
			Return Row < Rows.Count
		End Function

		Default Public ReadOnly Property Item(name As String) As Object
			Get
				Return Rows(Row)(Names.IndexOf(name))
			End Get
		End Property

		Public Sub Close()
		End Sub
	End Class
End Namespace
