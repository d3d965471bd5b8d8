Imports System.Data.OleDb

''' <summary>
''' Keeps one open connection to the database file given at construction and rebuilds its tables in
''' place.
''' </summary>
Public Class ClsR_Banco

	Private ObjCn As ClsR_Conexao
	Private StrPathDb As String

	Sub New(ByVal pStrBanco As String)
		'Cria a conexão
		ObjCn = New ClsR_Conexao
		' The path is stored only after Open succeeds, so a failed open leaves no object behind.
		ObjCn.Open(pStrBanco)
		StrPathDb = pStrBanco
	End Sub

	Function DeleteTable(ByVal pStrTable As String)
		ObjCn.Execute("drop table " & pStrTable)
	End Function

	Function CreateTable(ByVal pStrTable As String, ByVal pLstFields As Collection)
		Dim ObjField As ClsR_Field
		Dim StrSql As String
		Dim StrSeparator As String = ""
		Dim StrSqlType As String

		'laco for eacho para ler os parametros passados na collection
		For Each ObjField In pLstFields
			Select Case ObjField.Type
				Case ClsR_Field.Types.Number
					StrSqlType = "Numeric"
				Case ClsR_Field.Types.Text
					StrSqlType = "Char"
			End Select
			' Fields are joined with commas, and the first gets an empty separator, so a Text
			' field named COD with size 10 gives "COD Char(10)".
			StrSql = StrSql & StrSeparator & ObjField.Name & " " & StrSqlType & "(" & ObjField.Size.ToString & ")"
			StrSeparator = ","
		Next

		ObjCn.Execute("create table " & pStrTable & " ( " & StrSql & " )")
	End Function

	Function ThereIsTable(ByVal pStrTableName As String) As Boolean
		' The array can hold empty slots after the last table name, and those never match.
		Dim ArrStrTables() As String = ObjCn.GetTables
		Dim I As Integer
		For I = 0 To ArrStrTables.Length - 1
			If ArrStrTables.GetValue(I) = pStrTableName Then
				ThereIsTable = True
				Exit For
			End If
		Next
	End Function

	''' <summary>
	''' Reads every row, drops the table, recreates it with all old columns as text plus the new
	''' fields, then reinserts the rows. Does nothing if the table is not found.
	''' </summary>
	Sub UpdateTable(ByVal pStrTableName As String, Optional ByVal pLstNewFields As Collection = Nothing)
		If pLstNewFields Is Nothing Then pLstNewFields = New Collection
		If ThereIsTable(pStrTableName) = True Then
			'OK A tabela existe
			Dim StrSql As String
			Dim IntSize As Integer
			Dim ObjDsTemp As New DataSet
			Dim ObjDtTemp As DataTable
			Dim ObjDcTemp As DataColumn
			Dim ObjOleDa As OleDbDataAdapter
			Dim LstOldFields As Collection
			Dim LstFields As Collection
			Dim ObjField As ClsR_Field
			Dim ObjFieldTemp As ClsR_Field
			Dim ObjDwTemp As DataRow
			Dim LstValueField As Collection
			Dim StrPathDir As String
			Dim ObjFieldValue As ClsR_Field
			Dim IntPos As Integer

			'Obtem o diretorio do banco
			IntPos = StrPathDb.LastIndexOf("\")
			' A path without a backslash gives an empty directory.
			StrPathDir = StrPathDb.Substring(0, Math.Max(IntPos, 0))

			'Passo um: selecionar todos os dados
			StrSql = "select * from " & pStrTableName
			ObjOleDa = New OleDbDataAdapter(StrSql, ObjCn.ObjCon)
			' The rows are reinserted from this in-memory copy after the drop.
			ObjOleDa.Fill(ObjDsTemp, pStrTableName)

			'cria nova collection
			LstFields = New Collection

			'Passo dois: Criar a mesma tabela, só com o tamanho de cada coluna
			'sendo os itens "text" obtemos no banco o tamanho e assim criamos uma
			'nova tabela com um tamanho maior

			'Traz a collection com cada campo
			ObjDtTemp = ObjDsTemp.Tables(pStrTableName)

			LstOldFields = ObjCn.GetFields(pStrTableName)

			For Each ObjDcTemp In ObjDtTemp.Columns

				For Each ObjField In LstOldFields
					If ObjField.Name = ObjDcTemp.ColumnName Then
						' If no schema column matches, IntSize keeps the previous column's size,
						' or 0 for the first column.
						IntSize = ObjField.Size
					End If
				Next

				' Every old column is recreated as Text, whatever its original type.
				ObjFieldTemp = New ClsR_Field(ObjDcTemp.ColumnName, IntSize, ClsR_Field.Types.Text)

				LstFields.Add(ObjFieldTemp)
			Next

			' The drop, the create and the inserts run in one transaction. A failed statement rolls
			' it back and ends the rebuild, so the table stays as it was, with all its rows.
			ObjCn.ObjTrans = ObjCn.ObjCon.BeginTransaction
			'Deleta a tabela
			DeleteTable(pStrTableName)

			'Cria uma nova tabela
			For Each ObjField In pLstNewFields
				LstFields.Add(ObjField)
			Next

			' New fields come after the old ones. InsertData relies on this order for its
			' positional values.
			CreateTable(pStrTableName, LstFields)
			If ObjCn.ObjTrans Is Nothing Then Exit Sub

			'cria as colunas novas

			For Each ObjField In pLstNewFields
				ObjDcTemp = New DataColumn(ObjField.Name, System.Type.GetType("System.String"))
				ObjDcTemp.MaxLength = ObjField.Size
				' The new columns are added in memory so each row can carry the new field's value.
				ObjDtTemp.Columns.Add(ObjDcTemp)
			Next
			For Each ObjDwTemp In ObjDtTemp.Rows
				For Each ObjField In pLstNewFields
					' Every existing row gets the same Value for each new field.
					ObjDwTemp.Item(ObjField.Name) = ObjField.Value
				Next
			Next


			'passo tres: Inserir os dados utilizando o resultado da passo um
			For Each ObjDwTemp In ObjDtTemp.Rows
				LstValueField = New Collection
				For Each ObjField In LstFields
					ObjFieldValue = New ClsR_Field(ObjField.Name, ObjField.Size, ObjField.Type)
					' Values are read by name, so the order follows LstFields and not the
					' DataTable.
					ObjFieldValue.Value = ObjDwTemp.Item(ObjField.Name)
					LstValueField.Add(ObjFieldValue)
				Next
				InsertData(pStrTableName, LstValueField)
				If ObjCn.ObjTrans Is Nothing Then Exit Sub
			Next
			ObjCn.ObjTrans.Commit()
			ObjCn.ObjTrans = Nothing
		End If
	End Sub

	Function ThereIsField(ByVal pStrTableName As String, ByVal pStrFieldName As String) As Boolean
		Dim LstFields As Collection
		Dim I As Integer
		LstFields = ObjCn.GetFields(pStrTableName)
		' Collection indexes start at 1.
		For I = 1 To LstFields.Count
			If LstFields.Item(I).Name = pStrFieldName Then
				ThereIsField = True
				Exit For
			End If
		Next
	End Function

	Sub InsertData(ByVal pStrTableName As String, ByVal pLstFieldsValue As Collection)
		Dim ObjField As ClsR_Field
		Dim StrSql As String
		Dim StrSeparator As String = ""
		Dim LstValues As New Collection
		For Each ObjField In pLstFieldsValue
			StrSql = StrSql & StrSeparator & "?"
			' Every value is bound as a string.
			LstValues.Add("" & ObjField.Value)
			StrSeparator = ","
		Next
		ObjCn.Execute("insert into " & pStrTableName & " values (" & StrSql & ")", LstValues)
	End Sub

End Class
