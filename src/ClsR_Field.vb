''' <summary>
''' Holds one column's name, size, type and an optional value; the constructor sets all but the
''' value.
''' </summary>
Public Class ClsR_Field
	Public Enum Types
		Text = 0
		Number = 1
	End Enum
	Public Name As String
	Public Size As Integer
	Public Type As ClsR_Field.Types
	Public Value As Object

	Sub New(ByVal pStrName As String, ByVal pIntSize As Integer, ByVal pIntType As ClsR_Field.Types)
		Name = pStrName
		Size = pIntSize
		Type = pIntType
	End Sub
End Class
