Namespace VisUserInterfaceForm
Public Module CreateMultiLineMoudle
    ''' <summary>
    ''' Wraps each line wider than maxCharsInLine after its last space within that width (or cuts it
    ''' at the width), keeps at most maxLines lines and joins them with separator.
    ''' </summary>
    Public Function CreateMultiLine(ByVal text As String, ByVal separator As String, ByVal maxLines As Integer, ByVal maxCharsInLine As Integer) As String
        Dim lines As New List(Of String)
        For Each line As String In text.Split(CChar(separator))
            While line.Length > maxCharsInLine
                Dim cut As Integer = line.Substring(0, maxCharsInLine).LastIndexOf(" "c) + 1
                If cut <= 1 Then cut = maxCharsInLine
                lines.Add(line.Substring(0, cut))
                line = line.Substring(cut)
            End While
            lines.Add(line)
        Next
        If lines.Count > maxLines Then lines.RemoveRange(maxLines, lines.Count - maxLines)
        Return String.Join(separator, lines)
    End Function
End Module
End Namespace
