' Shows validation errors in a single-column list and moves focus to the control an error names.
' FillErrlist or FillErrListOnlyEssential turn error entries, each a PairCollection keyed by the
' Error_list_Item names, into ListViewItems whose SubItems(2) holds a control name. They order
' those items by the named control's TabIndex and then have the hosting frmUserInterfaceForm
' re-lay its content. Selecting a row records it in _SelectedItem and focuses the named control,
' and a mouse-up focuses the recorded row's control again. The Resize handler hides every column
' except the error text.
Imports System
Imports System.Windows.Forms
Imports FENVELIX.VisUserInterfaceForm
Public Class UCBottom
    Implements IComparer
    ''' <summary>
    ''' Row last recorded by the selection handler; Nothing until a row is selected, and read by the
    ''' mouse-up handler to refocus its control.
    ''' </summary>
    Public _SelectedItem As ListViewItem = Nothing
    ''' <summary>
    ''' Each column key is an Error_list_Item name, the same keys the error entries use. For a
    ''' 500-pixel list the widths here are 150, 200, 150 and 0, but the Resize call at the end then
    ''' overrides them.
    ''' </summary>
    Private Sub UCBottom_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lsvError.Columns.Clear()
        lsvError.Columns.Add(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.META_NAME), "META NAME", CInt(lsvError.Width / 100 * 30))
        lsvError.Columns.Add(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.ERROR_TEXT), "★ 확 인 사 항 ★", CInt(lsvError.Width - (lsvError.Width / 100 * 60)))
        lsvError.Columns.Add(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.CONTROL_NAME), "CONTROL NAME", CInt(lsvError.Width / 100 * 30))
        lsvError.Columns.Add(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.KORNAME), "한글명 ", 0)
        UCBottom_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Guarded by the column count because Resize can fire before Load has added the columns. Only
    ''' the error-text column stays visible: for a 500-pixel list the widths become 0, 490, 0, 0.
    ''' </summary>
    Private Sub UCBottom_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If lsvError.Columns.Count = 4 Then
            lsvError.Columns(0).Width = 0
            lsvError.Columns(1).Width = lsvError.Width - 10
            lsvError.Columns(2).Width = 0
            lsvError.Columns(3).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Maps TabIndex to Name for tab-stop controls directly inside From, not nested ones;
    ''' SortedList.Add throws ArgumentException if two such controls share a TabIndex.
    ''' </summary>
    Public Function GetListFormControls(ByVal From As UserControl) As SortedList(Of Integer, String)
        Dim ctrlList As SortedList(Of Integer, String) = New SortedList(Of Integer, String)

        For Each ctrl As Control In From.Controls
            If ctrl.TabStop Then
                ctrlList.Add(ctrl.TabIndex, ctrl.Name)
            End If
        Next

        Return ctrlList
    End Function

    ''' <summary>
    ''' IComparer entry point; the arguments are converted implicitly to KeyValuePair(Of Integer,
    ''' ListViewItem), so any other type fails at run time.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Return CompareErrorItemsByTabStop(x, y)
    End Function

    ''' <summary>
    ''' Ascending by key only: keys 2 and 999 give -1, and equal keys give 0 whatever the items are.
    ''' </summary>
    Public Function CompareErrorItemsByTabStop(ByVal x As KeyValuePair(Of Integer, ListViewItem), ByVal y As KeyValuePair(Of Integer, ListViewItem)) As Integer
        Dim return_value As Integer = 0

        If x.Key = y.Key Then
            return_value = 0
        ElseIf x.Key > y.Key Then
            return_value = 1
        Else
            return_value = -1
        End If

        Return return_value
    End Function

    ''' <summary>
    ''' Like FillErrlist but keeps only entries whose ESSENTIAL value is exactly "Y". With
    ''' errorListClear False the new rows are appended after existing rows and sorted only among
    ''' themselves. Always returns True.
    ''' </summary>
    Public Function FillErrListOnlyEssential(ByVal listError As List(Of PairCollection(Of String, String)) _
                            , ByVal formUI As UserControl, ByVal errorListClear As Boolean) As Boolean
        Dim return_value As Boolean = False

        Dim errSort As PairCollection(Of Integer, ListViewItem) = New PairCollection(Of Integer, ListViewItem)

        If errorListClear Then lsvError.Items.Clear()

        For Each tempPair As PairCollection(Of String, String) In listError

            Dim META_NAME As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.META_NAME)).Item(0).Value
            Dim ERROR_TEXT As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.ERROR_TEXT)).Item(0).Value
            Dim CONTROL_NAME As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.CONTROL_NAME)).Item(0).Value
            Dim KOR_NAME As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.KORNAME)).Item(0).Value
            Dim Essential As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.ESSENTIAL)).Item(0).Value

            Dim listItem As ListViewItem = New ListViewItem
            Dim ctrl As System.Windows.Forms.Control
            ' Column order matters: SubItems(2) holds the control name that the selection and
            ' mouse-up handlers look up.
            listItem.Text = META_NAME
            listItem.ToolTipText = ERROR_TEXT
            listItem.SubItems.Add(ERROR_TEXT)
            listItem.SubItems.Add(CONTROL_NAME)

            If Essential = "Y" Then

                ' Sort key is the TabIndex of the first control with that name anywhere under
                ' formUI; a blank or unknown name gets 999 so it lands after ordinary tab indexes.
                ' For example, controls at TabIndex 5 and 2 plus a blank name sort as 2, 5, 999.
                ' TabIndex is relative to each control's own parent, so nested controls compare by
                ' their index within their container.
                If CONTROL_NAME.Trim.Length > 0 Then
                    If formUI.Controls.Find(CONTROL_NAME, True).Length > 0 Then
                        ctrl = formUI.Controls.Find(CONTROL_NAME, True)(0)
                        errSort.Add(ctrl.TabIndex, listItem)
                    Else
                        errSort.Add(999, listItem)
                    End If
                Else
                    errSort.Add(999, listItem)
                End If
            End If
        Next

        errSort.Sort(AddressOf CompareErrorItemsByTabStop)

        For Each listViewItem As KeyValuePair(Of Integer, ListViewItem) In errSort
            lsvError.Items.Add(listViewItem.Value)
        Next

        ' formUI must be hosted in a frmUserInterfaceForm; its Resize routine is called directly
        ' to re-place the header and screen after the list changes.
        Dim temForm As frmUserInterfaceForm = formUI.ParentForm

        temForm.frmUserInterfaceForm_Resize(Nothing, Nothing)

        return_value = True

        Return return_value
    End Function
    ''' <summary>
    ''' Clears the list and shows every entry, essential or not, using the same sort as
    ''' FillErrListOnlyEssential. Always returns True.
    ''' </summary>
    Public Function FillErrlist(ByVal listError As List(Of PairCollection(Of String, String)), ByVal formUI As UserControl) As Boolean
        Dim return_value = False

        Dim errSort As PairCollection(Of Integer, ListViewItem) = New PairCollection(Of Integer, ListViewItem)

        lsvError.Items.Clear()
        For Each tempPair As PairCollection(Of String, String) In listError
            Dim META_NAME As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.META_NAME)).Item(0).Value
            Dim ERROR_TEXT As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.ERROR_TEXT)).Item(0).Value
            Dim CONTROL_NAME As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.CONTROL_NAME)).Item(0).Value
            Dim KOR_NAME As String = tempPair.FindByKey(System.Enum.GetName(GetType(FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item), FENVELIX.VisUserInterfaceForm.CInputType.Error_list_Item.KORNAME)).Item(0).Value

            Dim listItem As ListViewItem = New ListViewItem
            Dim ctrl As System.Windows.Forms.Control
            listItem.Text = META_NAME
            listItem.ToolTipText = ERROR_TEXT
            listItem.SubItems.Add(ERROR_TEXT)
            listItem.SubItems.Add(CONTROL_NAME)

            If CONTROL_NAME.Trim.Length > 0 Then
                If formUI.Controls.Find(CONTROL_NAME, True).Length > 0 Then
                    ctrl = formUI.Controls.Find(CONTROL_NAME, True)(0)
                    errSort.Add(ctrl.TabIndex, listItem)
                Else
                    errSort.Add(999, listItem)
                End If
            Else
                errSort.Add(999, listItem)
            End If
        Next

        errSort.Sort(AddressOf CompareErrorItemsByTabStop)

        For Each listViewItem As KeyValuePair(Of Integer, ListViewItem) In errSort
            lsvError.Items.Add(listViewItem.Value)
        Next

        Dim temForm As frmUserInterfaceForm = formUI.ParentForm

        temForm.frmUserInterfaceForm_Resize(Nothing, Nothing)

        return_value = True

        Return return_value
    End Function

    ''' <summary>
    ''' Needs a control named PanelContents on the parent form with at least two children.
    ''' Controls(1) is the hosted screen, and only an IUIFormStandard screen gets the item recorded
    ''' and its control focused.
    ''' </summary>
    Private Sub lsvError_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lsvError.ItemSelectionChanged

        Dim MainContainer As Control

        Dim ContentforCheck As Object

        MainContainer = Me.ParentForm.Controls.Find("PanelContents", True)(0)
        ContentforCheck = MainContainer.Controls(1)

        ' 선택된 오류항목 의미 _SelectedItem
        If TypeOf ContentforCheck Is IUIFormStandard Then
            _SelectedItem = e.Item

            ' The control name from SubItems(2) is searched across the whole parent form; a name
            ' with no match leaves focus where it is.
            If Me.ParentForm.Controls.Find(e.Item.SubItems(2).Text, True).Length > 0 Then
                MainContainer = Me.ParentForm.Controls.Find(e.Item.SubItems(2).Text, True)(0)
                MainContainer.Select()
                MainContainer.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clicking an already-selected row raises no selection change, so this handler focuses the
    ''' recorded row's control again on every mouse-up.
    ''' </summary>
    Private Sub lsvError_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvError.MouseUp

        Dim MainContainer As Control

        Dim ContentforCheck As Object

        MainContainer = Me.ParentForm.Controls.Find("PanelContents", True)(0)
        ContentforCheck = MainContainer.Controls(1)

        ' 선택된 오류항목 의미 _SelectedItem
        If TypeOf ContentforCheck Is IUIFormStandard Then

        End If

        If Not IsNothing(_SelectedItem) Then
            If Me.ParentForm.Controls.Find(_SelectedItem.SubItems(2).Text, True).Length > 0 Then
                MainContainer = Me.ParentForm.Controls.Find(_SelectedItem.SubItems(2).Text, True)(0)
                MainContainer.Select()
                MainContainer.Focus()
            End If
        End If
    End Sub

    Public Sub Clear()
        lsvError.Items.Clear()
    End Sub

    ''' <summary>
    ''' Keeps the list 30 pixels narrower than the whole control whenever the footer panel resizes.
    ''' </summary>
    Private Sub panFooter_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panFooter.Resize
        lsvError.Width = Me.Width - 30
    End Sub
End Class
