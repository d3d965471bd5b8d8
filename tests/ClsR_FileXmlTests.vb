''' <summary>
''' Writes a DataSet named Dados with two CABO rows to in.xml and loads it through ClsR_FileXml.
''' Save with out.xml and CABO must write a file that reads back with A1 then B2, in that order.
''' EraseFile must then remove out.xml.
''' </summary>
Public Class ClsR_FileXmlTests

	<Fact>
	Public Sub ReadsSavesAndErasesTheDataSet()
		Dim StrDir As String = PrincipalTests.NewDir
		Dim StrIn As String = Path.Combine(StrDir, "in.xml"), StrOut As String = Path.Combine(StrDir, "out.xml")
		Dim ObjDs As New DataSet("Dados")
		ObjDs.Tables.Add("CABO").Columns.Add("CABO_KEY")
		ObjDs.Tables("CABO").Rows.Add("A1")
		ObjDs.Tables("CABO").Rows.Add("B2")
		ObjDs.WriteXml(StrIn)

		Dim ObjXml As New ClsR_FileXml(StrIn)
		ObjXml.Save(StrOut, "CABO")
		Dim ObjRead As New DataSet
		ObjRead.ReadXml(StrOut)
		Assert.Equal({"A1", "B2"}, ObjRead.Tables("CABO").Select().Select(Function(r) CStr(r(0))).ToArray())

		ObjXml.EraseFile(StrOut)
		Assert.False(File.Exists(StrOut))
	End Sub

End Class
