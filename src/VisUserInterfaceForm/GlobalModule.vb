Namespace VisUserInterfaceForm
Public Module GlobalModule
    ''' <summary>
    ''' Turns every line break (CRLF, CR or LF) into CRLF; empty text gives Nothing.
    ''' </summary>
    Public Function FilterStringEnterKey(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return Nothing
        Return text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
    End Function
End Module
End Namespace
