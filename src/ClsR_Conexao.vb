' Opens an OLE DB connection to a Jet database file, then runs SQL statements and schema queries
' on it. Open must be called before any other member except the constructor, since each of them
' uses the connection it creates. A statement joins the transaction in ObjTrans whenever a caller
' has set it. The schema queries return table names, or column definitions as ClsR_Field objects.
Imports System.Data.OleDb

Public Class ClsR_Conexao

	Private FlgCon As Integer
	''' <summary>
	''' Created by Open. Callers also use it directly, for example to fill data adapters and to
	''' begin transactions.
	''' </summary>
	Public ObjCon As OleDbConnection
	' The pending transaction, if any. A failed statement rolls it back and clears it.
	Public ObjTrans As OleDbTransaction

	Sub New()
	End Sub

	Sub Open(ByVal pStrBanco As String)
		Dim StrBanco As String
		Dim StrBanco_Config As String
		' The caller's file path is placed between this provider prefix and the Jet settings that
		' follow.
		StrBanco = "Provider=Microsoft.Jet.OLEDB.4.0;Password='';User ID=Admin;Data Source="
		StrBanco_Config = ";Mode=ReadWrite|Share Deny None;Extended Properties='';Jet OLEDB:System database='';Jet OLEDB:Registry Path='';Jet OLEDB:Database Password='';Jet OLEDB:Engine Type=5;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:New Database Password='';Jet OLEDB:Create System Database=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:SFP=False"

		ObjCon = New OleDbConnection(StrBanco & pStrBanco & StrBanco_Config)
		ObjCon.Open()
	End Sub

	Sub Close()
		ObjCon.Close()
	End Sub

	Function Execute(ByVal pStrSql As String)
		Dim ObjCmd As New OleDbCommand
		Try
			ObjCmd.Connection = ObjCon
			ObjCmd.CommandText = pStrSql
			ObjCmd.Transaction = ObjTrans
			' Returns the number of rows affected. After an OleDbException it shows the message,
			' rolls back the pending transaction and returns Nothing.
			Execute = ObjCmd.ExecuteNonQuery
		Catch ObjOleDbException As OleDbException
			MsgBox(ObjOleDbException.Message)
			If Not ObjTrans Is Nothing Then
				ObjTrans.Rollback()
				ObjTrans = Nothing
			End If
		End Try
	End Function

	''' <summary>
	''' Each value becomes an unnamed positional parameter, so the values must come in the same
	''' order as the ? markers in the SQL.
	''' </summary>
	Function Execute(ByVal pStrSql As String, ByVal pLstValues As Collection)
		Dim ObjCmd As New OleDbCommand
		Dim ObjValue As Object
		Try
			ObjCmd.Connection = ObjCon
			ObjCmd.CommandText = pStrSql
			ObjCmd.Transaction = ObjTrans
			For Each ObjValue In pLstValues
				ObjCmd.Parameters.Add(New OleDbParameter("?", ObjValue))
			Next
			Execute = ObjCmd.ExecuteNonQuery
		Catch ObjOleDbException As OleDbException
			MsgBox(ObjOleDbException.Message)
			If Not ObjTrans Is Nothing Then
				ObjTrans.Rollback()
				ObjTrans = Nothing
			End If
		End Try
	End Function

	Function GetTables() As String()
		' The array starts with 26 slots and grows by one for each table past that. With fewer
		' tables the trailing slots stay Nothing; for example, 3 tables fill slots 0 to 2 and
		' leave 3 to 25 empty.
		Dim ArrStrResult(25) As String
		Dim ObjDt As DataTable
		Dim ObjDw As DataRow
		Dim I As Integer
		' The restriction filters on the table type "TABLE", so views and system tables are left
		' out. Item 2 of each row is the table name.
		ObjDt = ObjCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
		I = 0
		For Each ObjDw In ObjDt.Rows
			If I > ArrStrResult.Length - 1 Then
				ReDim Preserve ArrStrResult(I)
			End If
			ArrStrResult.SetValue(ObjDw.Item(2), I)
			I = I + 1
		Next
		GetTables = ArrStrResult
	End Function

	Function GetFields(ByVal pStrTableName As String) As Collection
		Dim LstFields As New Collection
		Dim ObjDt As DataTable
		Dim ObjDw As DataRow
		Dim ObjClsR_Field As ClsR_Field
		Dim IntType As ClsR_Field.Types
		Dim ObjDataType As Object
		ObjDt = ObjCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, pStrTableName, Nothing})

		For Each ObjDw In ObjDt.Rows
			' Column 11 is DATA_TYPE.
			ObjDataType = ObjDw.Item(11)
			' Only wide-character columns count as Text. Every other data type, dates included, is
			' treated as Number.
			If ObjDataType = OleDbType.WChar Then
				IntType = ClsR_Field.Types.Text
			Else
				IntType = ClsR_Field.Types.Number
			End If
			' Column 3 is COLUMN_NAME and column 13 is CHARACTER_MAXIMUM_LENGTH, which is null for
			' numbers and dates: those get 255, the widest Char, so their values fit as text.
			ObjClsR_Field = New ClsR_Field(ObjDw.Item(3), IIf(IsDBNull(ObjDw.Item(13)), 255, ObjDw.Item(13)), IntType)
			LstFields.Add(ObjClsR_Field)
		Next

		GetFields = LstFields
	End Function

End Class
