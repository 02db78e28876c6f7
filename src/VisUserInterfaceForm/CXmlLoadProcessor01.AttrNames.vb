' Maps a numeric code of XmlSaveFileAttrName or XmlMetaCotrolFileAttrName to the member name,
' which the XML code uses as the literal attribute name; a number with no member gives Nothing.
Namespace VisUserInterfaceForm
Partial Public Class CXmlLoadProcessor01

	Public Shared Function GetXmlSaveFileAttrName(ByVal Num As Integer) As String
		Dim ReturnValue As String = Nothing

		ReturnValue = [Enum].GetName(GetType(XmlSaveFileAttrName), Num)
		Return ReturnValue

	End Function

	Public Shared Function GetXmlMetaCotrolFileAttrName(ByVal Num As Integer) As String
		Dim ReturnValue As String = Nothing

		ReturnValue = [Enum].GetName(GetType(XmlMetaCotrolFileAttrName), Num)
		Return ReturnValue

	End Function

End Class
End Namespace
