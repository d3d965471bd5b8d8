''' <summary>
''' Wraps a DataSet, either read from an XML file or passed in by a caller, and writes it back to
''' XML. Save writes the whole set, whatever table name is passed. EraseFile deletes the file at the
''' given path.
''' </summary>
Public Class ClsR_FileXml

	Private ObjDataSet As DataSet

	Sub New(ByVal pStrArqXml As String)
		LoadFromFile(pStrArqXml)
	End Sub

	Sub New(ByVal pObjDataSet As DataSet)
		LoadFromDataset(pObjDataSet)
	End Sub

	Function Save(ByVal pStrArqXML As String, ByVal pStrTable As String)
		If Not ObjDataSet Is Nothing Then
			ObjDataSet.WriteXml(pStrArqXML)
		End If
	End Function

	Function EraseFile(ByVal pStrArqXML As String)
		Kill(pStrArqXML)
	End Function


	'Funcoes privadas

	Private Function LoadFromFile(ByVal pStrArqXml As String)
		ObjDataSet = New DataSet
		ObjDataSet.ReadXml(pStrArqXml)
	End Function

	Private Function LoadFromDataset(ByVal pObjDataSet As DataSet)
		ObjDataSet = pObjDataSet
	End Function


End Class
