''' <summary>
''' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), a Windows component, and for the
''' System.Data.OleDb classes, which Mono leaves unimplemented. Built only outside Windows. Holds
''' just the members that the program calls and hands the work on to SQLite through
''' Mono.Data.Sqlite: the file named by Data Source is an SQLite database, and the rest of the Jet
''' connection string is ignored.
''' </summary>
Namespace Global.System.Data.OleDb

	Public Class OleDbConnection
		Public ConnectionString As String
		Friend ObjSqlite As Global.Mono.Data.Sqlite.SqliteConnection

		Sub New()
		End Sub

		Sub New(ByVal pStrConnection As String)
			ConnectionString = pStrConnection
		End Sub

		Sub Open()
			Dim StrFile As String = Text.RegularExpressions.Regex.Match(ConnectionString, "Data Source=([^;]*)").Groups(1).Value
			' As with Jet, a file that does not exist is not created.
			ObjSqlite = New Global.Mono.Data.Sqlite.SqliteConnection("Data Source=" & StrFile & ";FailIfMissing=True")
			ObjSqlite.Open()
		End Sub

		Sub Close()
			ObjSqlite.Close()
		End Sub

		Function BeginTransaction() As OleDbTransaction
			Return New OleDbTransaction With {.ObjSqlite = ObjSqlite.BeginTransaction}
		End Function

		''' <summary>
		''' The Tables rowset lists the database's own tables; the Columns rowset lists the columns
		''' of the table named by restriction 2. Columns come in OLE DB's order, read by position.
		''' </summary>
		Function GetOleDbSchemaTable(ByVal pGuid As Guid, ByVal pRestrictions As Object()) As DataTable
			Dim ObjDt As New DataTable
			Dim ObjCmd As New Global.Mono.Data.Sqlite.SqliteCommand("select name from sqlite_master where type = 'table' and name not like 'sqlite%'", ObjSqlite)
			If pGuid = OleDbSchemaGuid.Tables Then
				For Each StrColumn As String In Split("TABLE_CATALOG TABLE_SCHEMA TABLE_NAME TABLE_TYPE")
					ObjDt.Columns.Add(StrColumn)
				Next
				Using ObjReader = ObjCmd.ExecuteReader
					While ObjReader.Read
						ObjDt.Rows.Add(Nothing, Nothing, ObjReader.GetString(0), "TABLE")
					End While
				End Using
			Else
				For Each StrColumn As String In Split("TABLE_CATALOG TABLE_SCHEMA TABLE_NAME COLUMN_NAME COLUMN_GUID COLUMN_PROPID ORDINAL_POSITION COLUMN_HASDEFAULT COLUMN_DEFAULT COLUMN_FLAGS IS_NULLABLE DATA_TYPE TYPE_GUID CHARACTER_MAXIMUM_LENGTH")
					ObjDt.Columns.Add(StrColumn, GetType(Object))
				Next
				ObjCmd.CommandText = "select cid + 1, name, type from pragma_table_info(?)"
				ObjCmd.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter With {.Value = pRestrictions(2)})
				Using ObjReader = ObjCmd.ExecuteReader
					While ObjReader.Read
						Dim StrType As String = ObjReader.GetString(2).ToUpper
						Dim ObjSize As Object = DBNull.Value
						Dim ObjMatch = Text.RegularExpressions.Regex.Match(StrType, "\((\d+)\)")
						If ObjMatch.Success Then ObjSize = CInt(ObjMatch.Groups(1).Value)
						' DATA_TYPE follows SQLite's type affinity: WChar for text, Integer for integers,
						' Double for the rest.
						Dim IntType As Integer = If(StrType Like "*CHAR*" OrElse StrType Like "*TEXT*" OrElse StrType Like "*CLOB*", OleDbType.WChar, If(StrType Like "*INT*", OleDbType.Integer, OleDbType.Double))
						ObjDt.Rows.Add(Nothing, Nothing, pRestrictions(2), ObjReader.GetString(1), Nothing, Nothing, ObjReader.GetInt64(0), False, Nothing, Nothing, True, IntType, Nothing, ObjSize)
					End While
				End Using
			End If
			Return ObjDt
		End Function
	End Class

	Public Class OleDbSchemaGuid
		Public Shared ReadOnly Tables As Guid = Guid.NewGuid
		Public Shared ReadOnly Columns As Guid = Guid.NewGuid
	End Class

	Public Class OleDbTransaction
		Friend ObjSqlite As Global.Mono.Data.Sqlite.SqliteTransaction

		Sub Commit()
			ObjSqlite.Commit()
		End Sub

		Sub Rollback()
			ObjSqlite.Rollback()
		End Sub
	End Class

	Public Class OleDbParameter
		Public Value As Object

		''' <summary>The name is not matched: parameters fill the "?" placeholders in order.</summary>
		Sub New(ByVal pStrName As String, ByVal pObjValue As Object)
			Value = pObjValue
		End Sub
	End Class

	Public Class OleDbCommand
		Public Connection As OleDbConnection
		Public CommandText As String
		Public Transaction As OleDbTransaction
		Public Parameters As New Collections.Generic.List(Of OleDbParameter)

		Function ExecuteNonQuery() As Integer
			Dim ObjCmd As New Global.Mono.Data.Sqlite.SqliteCommand(CommandText, Connection.ObjSqlite)
			If Transaction IsNot Nothing Then ObjCmd.Transaction = Transaction.ObjSqlite
			For Each ObjParameter As OleDbParameter In Parameters
				ObjCmd.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter With {.Value = ObjParameter.Value})
			Next
			Try
				Return ObjCmd.ExecuteNonQuery
			Catch ObjException As Global.Mono.Data.Sqlite.SqliteException
				Throw New OleDbException(ObjException.Message)
			End Try
		End Function
	End Class

	Public Class OleDbDataAdapter
		Private ObjAdapter As Global.Mono.Data.Sqlite.SqliteDataAdapter

		Sub New(ByVal pStrSelect As String, ByVal pObjConnection As OleDbConnection)
			ObjAdapter = New Global.Mono.Data.Sqlite.SqliteDataAdapter(pStrSelect, pObjConnection.ObjSqlite)
		End Sub

		Function Fill(ByVal pObjDataSet As DataSet, ByVal pStrTable As String) As Integer
			Return ObjAdapter.Fill(pObjDataSet, pStrTable)
		End Function
	End Class

	Public Class OleDbException
		Inherits Exception

		Sub New(ByVal pStrMessage As String)
			MyBase.New(pStrMessage)
		End Sub
	End Class

End Namespace
