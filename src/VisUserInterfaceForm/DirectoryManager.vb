Namespace VisUserInterfaceForm
''' <summary>
''' Folders of the program: CONFIG holds MetaControl.xml beside the program.
''' </summary>
Public Class DirectoryManager
    Public Property ProgramName As String

    Public ReadOnly Property CONFIG() As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CONFIG")
        End Get
    End Property
End Class
End Namespace
