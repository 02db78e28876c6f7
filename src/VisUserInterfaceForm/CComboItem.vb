Namespace VisUserInterfaceForm
''' <summary>
''' One combo entry; bind a list of them with DisplayMember "TEXT" and ValueMember "VALUE".
''' </summary>
Public Class CComboItem
    Public Property VALUE As String
    Public Property TEXT As String

    Public Sub New(ByVal value As String, ByVal text As String)
        Me.VALUE = value
        Me.TEXT = text
    End Sub
End Class
End Namespace
