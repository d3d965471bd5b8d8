''' <summary>
''' Builds 27 tables holding only CODIGO with sqlite3, then expects ClsR_Banco to find table T27 but
''' no NOME field in it.
''' </summary>
Public Class ClsR_BancoTests

	<Fact>
	Public Sub FindsTablesPastTheFirst26AndMissingFields()
		Dim StrDb As String = Path.Combine(PrincipalTests.NewDir, "base.mdb")
		Dim StrSql As String = ""
		For I As Integer = 1 To 27
			StrSql = StrSql & "create table T" & I & " (CODIGO Char(6));"
		Next
		PrincipalTests.Sqlite(StrDb, StrSql)
		Dim ObjBanco As New ClsR_Banco(StrDb)
		Assert.True(ObjBanco.ThereIsTable("T27"))
		Assert.False(ObjBanco.ThereIsField("T27", "NOME"))
	End Sub

End Class
