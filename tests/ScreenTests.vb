Imports System.Drawing.Printing

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test here shows real windows, and parallel test runs are turned off for the whole
''' assembly.
''' </summary>
Public Class ScreenTests

    ''' <summary>
    ''' Searches all nested children and takes the first control with that name. No match makes the
    ''' index throw IndexOutOfRangeException, and a control of another type fails the cast.
    ''' </summary>
    Friend Shared Function Field(Of T As Control)(ByVal screen As Control, ByVal name As String) As T
        Return CType(screen.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub WindowShowsTheScreenWithTheConfiguredRules()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            ' frmUserInterfaceForm places the UCTop header first and the screen itself second
            ' inside PanelContents.
            Dim contents As Control = window.Controls.Find("PanelContents", True)(0)
            Assert.IsType(Of UCTop)(contents.Controls(0))
            Assert.Same(screen, contents.Controls(1))
            Dim applicant As CInputTextBox = Field(Of CInputTextBox)(screen, "txtApplicant")
            ' The configured rules make the applicant required with MaxLength 35, limit the amount
            ' to 15 digits, and preselect KR in the country combo.
            Assert.True(applicant.IsRequired)
            Assert.Equal(35, applicant.MaxLength)
            Assert.Equal(15, Field(Of VisCurrencyTextBox.CurrencyTextBox)(screen, "txtAmount").AmountLength)
            Assert.Equal("KR", Field(Of CComboBox)(screen, "cboCountry").SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub SavedDataLoadsBackIntoAFreshScreen()
        ' Round trip: fill every field, build the save data, and write it with SaveXMLDataFile.
        ' Then load the file into a second screen in its own window and compare field by field.
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Field(Of CInputTextBox)(screen, "txtApplicant").Text = "KOREA TRADE CO"
            ' FormattedText carries the ∬ line separator, which must come back unchanged.
            Field(Of CInputTextBox)(screen, "txtGuaranteeText").FormattedText = "WE GUARANTEE∬PAYMENT ON DEMAND"
            Field(Of VisCurrencyTextBox.CurrencyTextBox)(screen, "txtAmount").Text = "1234567.5"
            Field(Of DateTimePicker)(screen, "dtpExpiryDate").Checked = True
            Field(Of DateTimePicker)(screen, "dtpExpiryDate").Value = New Date(2030, 3, 31)
            Field(Of CComboBox)(screen, "cboCountry").SelectedValue = "JP"
            Field(Of CheckBox)(screen, "chkPartialDrawing").Checked = True
            Dim path As String = IO.Path.GetTempFileName()
            Dim data As CXml_META_VALUE = screen.MakeXMLSaveData()
            CXmlLoadProcessor01.SaveXMLDataFile(path, data.FormName, data.Version, data.MetaValues)

            Dim fresh As New ucExternalPayGuaranteeIssue
            Using freshWindow As New frmUserInterfaceForm(fresh)
                freshWindow.Show()
                Assert.NotNull(fresh.LoadXMLData(path))
                Assert.Equal("KOREA TRADE CO", Field(Of CInputTextBox)(fresh, "txtApplicant").Text)
                Assert.Equal("WE GUARANTEE∬PAYMENT ON DEMAND", Field(Of CInputTextBox)(fresh, "txtGuaranteeText").FormattedText)
                ' The amount comes back with thousands separators and its single decimal digit as
                ' typed.
                Assert.Equal("1,234,567.5", Field(Of VisCurrencyTextBox.CurrencyTextBox)(fresh, "txtAmount").Text)
                Assert.True(Field(Of DateTimePicker)(fresh, "dtpExpiryDate").Checked)
                ' Only the date part of the picker value is compared.
                Assert.Equal(New Date(2030, 3, 31), Field(Of DateTimePicker)(fresh, "dtpExpiryDate").Value.Date)
                Assert.Equal("JP", Field(Of CComboBox)(fresh, "cboCountry").SelectedValue)
                Assert.True(Field(Of CheckBox)(fresh, "chkPartialDrawing").Checked)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' SubItems(2) of an error row holds the control name, and SubItems(1) holds its message.
    ''' </summary>
    Private Shared Function ErrorControls(ByVal window As frmUserInterfaceForm) As String()
        Dim names As New List(Of String)
        For Each row As ListViewItem In window.UCBottom1.lsvError.Items
            names.Add(row.SubItems(2).Text)
        Next
        Return names.ToArray()
    End Function

    <Fact>
    Public Sub ErrorCheckListsMissingTooLongAndCrossCheckedFieldsInTabOrder()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            ' Applicant and amount are empty and the expiry lies in the past, so three rows appear
            ' in tab order. The expiry row is the cross-checked one.
            Field(Of DateTimePicker)(screen, "dtpExpiryDate").Checked = True
            Field(Of DateTimePicker)(screen, "dtpExpiryDate").Value = Date.Today.AddDays(-1)
            Assert.False(screen.OnErrorCheck())
            Assert.Equal(New String() {"txtApplicant", "txtAmount", "dtpExpiryDate"}, ErrorControls(window))
            Assert.Equal("신청인는(은) 필수 입력 항목 입니다.", window.UCBottom1.lsvError.Items(0).SubItems(1).Text)

            Field(Of CInputTextBox)(screen, "txtApplicant").Text = "ACME"
            ' Sixteen digits exceed AmountLength 15, and an expiry 30 days ahead passes, so only
            ' the amount row remains.
            Field(Of VisCurrencyTextBox.CurrencyTextBox)(screen, "txtAmount").Text = "1234567890123456"
            Field(Of DateTimePicker)(screen, "dtpExpiryDate").Value = Date.Today.AddDays(30)
            Assert.False(screen.OnErrorCheck())
            Assert.Equal(New String() {"txtAmount"}, ErrorControls(window))
            Assert.StartsWith("'보증금액' 은(는) 최대 길이 15 자를 초과", window.UCBottom1.lsvError.Items(0).SubItems(1).Text)

            Field(Of VisCurrencyTextBox.CurrencyTextBox)(screen, "txtAmount").Text = "1000"
            ' A valid screen returns True, and the error list is emptied.
            Assert.True(screen.OnErrorCheck())
            Assert.Empty(ErrorControls(window))
        End Using
    End Sub

    <Fact>
    Public Sub ClearRestoresTheDefaultsAndForgetsTheOpenedFile()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Field(Of CInputTextBox)(screen, "txtApplicant").Text = "ACME"
            Field(Of CComboBox)(screen, "cboCountry").SelectedValue = "US"
            Field(Of CheckBox)(screen, "chkPartialDrawing").Checked = True
            ' Loading the saved file gives the screen's processor a data file path. OnClear must
            ' forget that path, as well as restoring KR and unchecking the box.
            Dim path As String = IO.Path.GetTempFileName()
            Dim data As CXml_META_VALUE = screen.MakeXMLSaveData()
            CXmlLoadProcessor01.SaveXMLDataFile(path, data.FormName, data.Version, data.MetaValues)
            screen.LoadXMLData(path)

            Assert.True(screen.OnClear())
            Assert.Equal("", Field(Of CInputTextBox)(screen, "txtApplicant").Text)
            Assert.Equal("KR", Field(Of CComboBox)(screen, "cboCountry").SelectedValue)
            Assert.False(Field(Of CheckBox)(screen, "chkPartialDrawing").Checked)
            ' Processor is a non-public instance field, so it is read through reflection.
            Dim processor As CXmlLoadProcessor01 = CType(GetType(ucExternalPayGuaranteeIssue).GetField("Processor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(screen), CXmlLoadProcessor01)
            Assert.True(String.IsNullOrEmpty(processor._DataFilePath))
        End Using
    End Sub

    <Fact>
    Public Sub FieldsKeepTheirTextWhileTheWindowIsDisabledForADialog()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Field(Of CInputTextBox)(screen, "txtApplicant").Text = "ACME"
            ' Disabling and re-enabling the window, as a dialog does, must leave the field text
            ' untouched.
            window.Enabled = False
            window.Enabled = True
            Assert.Equal("ACME", Field(Of CInputTextBox)(screen, "txtApplicant").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EnterMovesFocusToTheNextFieldAndEscBack()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Dim applicant As CInputTextBox = Field(Of CInputTextBox)(screen, "txtApplicant")
            Dim guarantee As CInputTextBox = Field(Of CInputTextBox)(screen, "txtGuaranteeText")
            ' OnKeyUp and OnKeyPress are protected on Control, so reflection raises them directly.
            ' Enter on key up moves focus forward, and Esc (character 27) on key press moves it
            ' back.
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            applicant.Focus()
            GetType(Control).GetMethod("OnKeyUp", flags).Invoke(applicant, {New KeyEventArgs(Keys.Enter)})
            Assert.True(guarantee.Focused)
            GetType(Control).GetMethod("OnKeyPress", flags).Invoke(guarantee, {New KeyPressEventArgs(ChrW(27))})
            Assert.True(applicant.Focused)
        End Using
    End Sub

    <Fact>
    Public Sub CloseMarksTheWindowClosingAndDisposesIt()
        Dim screen As New ucExternalPayGuaranteeIssue
        ' There is no Using block because OnClose disposes the window itself, which the last
        ' assertion checks.
        Dim window As New frmUserInterfaceForm(screen)
        window.Show()
        Assert.True(screen.OnClose())
        Assert.True(window.IsClosing)
        Assert.True(window.IsDisposed)
    End Sub

    ''' <summary>
    ''' Rows of ink on a page separated by at least three blank rows.
    ''' </summary>
    Private Shared Function CountTextLines(ByVal page As Bitmap) As Integer
        ' A row counts as ink when any pixel is darker than brightness 0.5, and a new line counts
        ' only after at least three blank rows. blank starts at 3, so the first inked row opens a
        ' line. Example: ink, blank, ink makes one line; ink, three blanks, ink makes two.
        Dim lines As Integer = 0, blank As Integer = 3
        For y As Integer = 0 To page.Height - 1
            Dim ink As Boolean = False
            For x As Integer = 0 To page.Width - 1
                If page.GetPixel(x, y).GetBrightness() < 0.5 Then ink = True : Exit For
            Next
            If ink AndAlso blank >= 3 Then lines += 1
            blank = If(ink, 0, blank + 1)
        Next
        Return lines
    End Function

    <Fact>
    Public Sub SavedFilePrintsOneLinePerValueWithTheCountryName()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Field(Of CInputTextBox)(screen, "txtApplicant").Text = "ACME"
            Field(Of CComboBox)(screen, "cboCountry").SelectedValue = "JP"
            Dim path As String = IO.Path.GetTempFileName()
            Dim data As CXml_META_VALUE = screen.MakeXMLSaveData()
            ' The AddCountryName callback adds a COUNTRY_NAME value while the file is saved, so
            ' reading it back for printing finds the display text for JP.
            CXmlLoadProcessor01.SaveXMLDataFile(path, data.FormName, data.Version, data.MetaValues, New List(Of IUIFormStandard.MyDataAddFileSaveCallBack) From {AddressOf screen.AddCountryName})
            Dim saved As CXml_META_VALUE = New CXmlLoadProcessor01().LoadPrintXMLData(path)
            Assert.Equal("일본", CMetaNameValueType.FindMetaData(saved.MetaValues, "COUNTRY_NAME").Value)

            screen.ClearDataFileName(path)
            Dim output As String = IO.Path.GetTempFileName()
            Dim document As PrintDocument = screen.MakePrintDocument()
            ' StandardPrintController prints without a status dialog. PrintToFile sends the output
            ' to a temp file, and a non-empty file shows that something was printed.
            document.PrintController = New StandardPrintController
            document.PrinterSettings.PrintToFile = True
            document.PrinterSettings.PrintFileName = output
            document.Print()
            Assert.True(New IO.FileInfo(output).Length > 0)

            ' PreviewPrintController renders pages to images. The first page must hold one text
            ' line per saved value plus one more line.
            Dim preview As New PreviewPrintController
            document = screen.MakePrintDocument()
            document.PrintController = preview
            document.Print()
            Assert.Equal(1 + saved.MetaValues.Count, CountTextLines(CType(preview.GetPreviewPageInfo()(0).Image, Bitmap)))
        End Using
    End Sub
End Class
