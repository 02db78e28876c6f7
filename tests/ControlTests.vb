''' <summary>
''' Drives the custom WinForms controls through their public members and checks what they show
''' afterwards. It covers a CComboBox committing or rolling back a selection, the UCBottom error
''' list filled from rows built by Errors and read back by ListedMetas, the tab-stop list UCBottom
''' builds from a screen, and UCTop loading a header picture from a file path. The error-list tests
''' depend on the tab order of ucExternalPayGuaranteeIssue, so its control names reappear in the row
''' data.
''' </summary>
Public Class ControlTests

    <Fact>
    Public Sub ComboCommitKeepsYesAndGoesBackOnNoOrCancel()
        ' Commit with Yes stores the current index, while No and Cancel put back the last stored
        ' one. Trace: 1 is kept, then 2 rolls back to 1, 0 rolls back to 1, and a new Yes keeps 2.
        Using window As New Form
            Dim combo As New CComboBox
            combo.Items.AddRange(New Object() {"A", "B", "C"})
            window.Controls.Add(combo)
            window.Show()
            combo.SelectedIndex = 1
            combo.Commit(DialogResult.Yes)
            combo.SelectedIndex = 2
            combo.Commit(DialogResult.No)
            Assert.Equal(1, combo.SelectedIndex)
            combo.SelectedIndex = 0
            combo.Commit(DialogResult.Cancel)
            Assert.Equal(1, combo.SelectedIndex)
            combo.SelectedIndex = 2
            combo.Commit(DialogResult.Yes)
            Assert.Equal(2, combo.SelectedIndex)
        End Using
    End Sub

    ''' <summary>
    ''' Each row is {meta name, control name, Y/N flag}. The error text is the meta name plus "
    ''' error", and the flag decides whether FillErrListOnlyEssential keeps the row.
    ''' </summary>
    Private Shared Function Errors(ByVal ParamArray rows()() As String) As List(Of PairCollection(Of String, String))
        Dim list As New List(Of PairCollection(Of String, String))
        For Each row As String() In rows
            CreateErrorList.AddErrorList(list, row(0), row(0) & " error", row(1), Nothing, row(2))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Returns the Text of each list item, which holds the meta name of that error row.
    ''' </summary>
    Private Shared Function ListedMetas(ByVal bottom As UCBottom) As String()
        Dim names As New List(Of String)
        For Each row As ListViewItem In bottom.lsvError.Items
            names.Add(row.Text)
        Next
        Return names.ToArray()
    End Function

    <Fact>
    Public Sub ErrorListSortsByTabIndexAndFiltersEssentialRows()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Dim bottom As UCBottom = window.UCBottom1
            ' Rows are ordered by the TabIndex of their control on the screen: applicant, amount,
            ' then partial drawing. txtNowhere matches no control and lands last.
            bottom.FillErrlist(Errors({"PARTIAL", "chkPartialDrawing", "N"}, {"OTHER", "txtNowhere", "N"}, {"APPLICANT", "txtApplicant", "N"}, {"AMOUNT", "txtAmount", "N"}), screen)
            Assert.Equal(New String() {"APPLICANT", "AMOUNT", "PARTIAL", "OTHER"}, ListedMetas(bottom))

            ' Only rows flagged Y survive, so AMOUNT is dropped. With True the earlier four rows
            ' are replaced, while the False call below keeps APPLICANT and COUNTRY and adds
            ' PARTIAL after them.
            bottom.FillErrListOnlyEssential(Errors({"COUNTRY", "cboCountry", "Y"}, {"AMOUNT", "txtAmount", "N"}, {"APPLICANT", "txtApplicant", "Y"}), screen, True)
            Assert.Equal(New String() {"APPLICANT", "COUNTRY"}, ListedMetas(bottom))
            bottom.FillErrListOnlyEssential(Errors({"PARTIAL", "chkPartialDrawing", "Y"}), screen, False)
            Assert.Equal(New String() {"APPLICANT", "COUNTRY", "PARTIAL"}, ListedMetas(bottom))
        End Using
    End Sub

    <Fact>
    Public Sub GetListFormControlsListsTabStopsByTabIndex()
        ' The SortedList keys are tab indexes, so Values come out in tab order; no window is shown
        ' for this call.
        Dim tabStops As SortedList(Of Integer, String) = New UCBottom().GetListFormControls(New ucExternalPayGuaranteeIssue)
        Assert.Equal(New String() {"txtApplicant", "txtGuaranteeText", "txtAmount", "dtpExpiryDate", "cboCountry", "chkPartialDrawing"}, tabStops.Values)
    End Sub

    <Fact>
    Public Sub HeaderLoadsItsImageFromImageLocation()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
        Using picture As New Bitmap(40, 20)
            picture.Save(path, Imaging.ImageFormat.Png)
        End Using
        Using window As New Form
            Dim header As New UCTop
            window.Controls.Add(header)
            window.Show()
            header.ImageLocation = path
            Dim waited As Integer = 0
            ' Pumps messages every 20 ms, for at most 5000 ms, until HeadImage holds the
            ' 40-pixel-wide picture. If the picture never appears, the size assertion fails.
            While (header.HeadImage Is Nothing OrElse header.HeadImage.Width <> 40) And waited < 5000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
                waited += 20
            End While
            Assert.Equal(New Size(40, 20), header.HeadImage.Size)
            Assert.Equal(path, header.ImageLocation)
        End Using
    End Sub
End Class
