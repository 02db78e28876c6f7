''' <summary>
''' An empty class with no members, visible only within its assembly.
''' </summary>
Friend Class CInputTextBox

End Class
