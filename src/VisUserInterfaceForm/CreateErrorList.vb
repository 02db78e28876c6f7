Namespace VisUserInterfaceForm
''' <summary>
''' Each entry is a fresh PairCollection holding five pairs, and the keys are the Error_list_Item
''' member names. Any code that reads an entry must look it up by those same names. The list is only
''' appended to and never checked for duplicates, and a Nothing list makes the Add call throw.
''' </summary>
Public Class CreateErrorList
    ''' <summary>
    ''' Appends one error entry keyed by the Error_list_Item names, as UCBottom reads it.
    ''' </summary>
    Public Shared Sub AddErrorList(ByVal list As List(Of PairCollection(Of String, String)), ByVal metaName As String, ByVal message As String, ByVal controlName As String, ByVal korName As String, ByVal essential As String)
        Dim item As New PairCollection(Of String, String)
        item.AddItem(CInputType.Error_list_Item.META_NAME.ToString, metaName)
        item.AddItem(CInputType.Error_list_Item.ERROR_TEXT.ToString, message)
        item.AddItem(CInputType.Error_list_Item.CONTROL_NAME.ToString, controlName)
        item.AddItem(CInputType.Error_list_Item.KORNAME.ToString, korName)
        item.AddItem(CInputType.Error_list_Item.ESSENTIAL.ToString, essential)
        list.Add(item)
    End Sub
End Class
End Namespace
