Namespace VisUserInterfaceForm
Public Class GlobalConst
    ''' <summary>
    ''' Stands for a line break in saved values; callers split on its single character.
    ''' </summary>
    Public Const C_SEPARATE_DOUBLEINTEGRAL As String = "∬"
    Public Const C_FILE_METACONTROL As String = "MetaControl.xml"
    Public Const C_STRING_FILTER_WRITEONLY As String = "XML 데이터 파일 (*.xml)|*.xml"
End Class
End Namespace
