''' <summary>
''' Exercises CXmlLoadProcessor01 from its small conversion helpers up to full loads. It covers
''' typed text conversion in both directions, width checks on ∬-separated text, the COUNTRY section,
''' versioned form definitions, choosing which saved values may reach which control, writing values
''' into controls, and the LoadXMLData overloads. Files are first written to temp paths and then
''' read back.
''' </summary>
Public Class XmlLoadProcessorTests

    <Fact>
    Public Sub GetValueMetaValueConvertsEachTypeAndGivesNothingForBadText()
        ' The type name is trimmed and matched without regard to case. DATE accepts a slash or
        ' dash between a four-digit year and a two-digit month and day. An impossible day, month
        ' 13 or a one-digit month gives Nothing.
        Assert.Equal("abc", CXmlLoadProcessor01.GetValueMetaValue(" string ", "abc"))
        Assert.Equal(New Date(2013, 1, 10), CXmlLoadProcessor01.GetValueMetaValue("DATE", "2013/01/10"))
        Assert.Equal(New Date(2013, 1, 10), CXmlLoadProcessor01.GetValueMetaValue("date", "2013-01-10"))
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("DATE", "20130231"))
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("DATE", "20131301"))
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("DATE", "2013-1-10"))
        ' BOOL accepts "true" but not "yes", and unparsable INTEGER or DOUBLE text gives Nothing.
        ' The double is written with ToString, so its text matches the current culture.
        Assert.Equal(True, CXmlLoadProcessor01.GetValueMetaValue("BOOL", "true"))
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("BOOL", "yes"))
        Assert.Equal(42, CXmlLoadProcessor01.GetValueMetaValue("INTEGER", "42"))
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("INTEGER", "4x"))
        Assert.Equal(1.5, CXmlLoadProcessor01.GetValueMetaValue("DOUBLE", (1.5).ToString()))
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("DOUBLE", "x"))
        ' An unknown type name gives Nothing, even for valid digits.
        Assert.Null(CXmlLoadProcessor01.GetValueMetaValue("MONEY", "1"))
    End Sub

    <Fact>
    Public Sub SavedTextAndTypeNamesReadBackAsTheValue()
        ' GetTypeString names the type and GetValuetoStirng writes the text. Feeding both back
        ' into GetValueMetaValue must rebuild an equal value for each of these five types.
        For Each value As Object In New Object() {True, 42, "abc", New Date(2030, 3, 31), 1.5}
            Assert.Equal(value, CXmlLoadProcessor01.GetValueMetaValue(CXmlLoadProcessor01.GetTypeString(value), CXmlLoadProcessor01.GetValuetoStirng(value)))
        Next
        ' Dates are written as year-month-day with the time dropped, and Nothing becomes an empty
        ' STRING. Long is not handled and gives Nothing from both helpers.
        Assert.Equal("2030-03-31", CXmlLoadProcessor01.GetValuetoStirng(New Date(2030, 3, 31, 10, 30, 0)))
        Assert.Equal("", CXmlLoadProcessor01.GetValuetoStirng(Nothing))
        Assert.Equal("STRING", CXmlLoadProcessor01.GetTypeString(Nothing))
        Assert.Null(CXmlLoadProcessor01.GetValuetoStirng(5L))
        Assert.Null(CXmlLoadProcessor01.GetTypeString(5L))
    End Sub

    <Fact>
    Public Sub IsValidDataStringFormatMeasuresEveryLine()
        ' Each ∬-separated line is measured on its own. Lines of 3 and 5 characters fit width 5,
        ' while a 7-character line fails whether it is the second line or the only one.
        Assert.True(CXmlLoadProcessor01.IsValidDataStringFormat("ABC∬ABCDE", 5))
        Assert.False(CXmlLoadProcessor01.IsValidDataStringFormat("ABC∬ABCDEFG", 5))
        Assert.False(CXmlLoadProcessor01.IsValidDataStringFormat("ABCDEFG", 5))
    End Sub

    <Fact>
    Public Sub CountryListIsReadFromTheShippedConfig()
        Dim processor As New CXmlLoadProcessor01
        ' Reads VALUE, TEXT and CODE of each COUNTRY entry from the form file; there are 7
        ' entries, and the first has an empty CODE.
        Dim countries As PairCollection(Of String, PairCollection(Of String, String)) = processor.LoadXmlSection(processor._FilePathXmlVersionedForm, "COUNTRY", New String() {"VALUE", "TEXT", "CODE"})
        Assert.Equal(7, countries.Count)
        Assert.Equal("", countries(0).Value.FindByKey("CODE")(0).Value)
        ' By default the lookup goes from VALUE to TEXT. Passing TEXT and VALUE reverses the
        ' direction, and an unknown value gives Nothing.
        Assert.Equal("미국", CXmlLoadProcessor01.FindTextByValueInCountryTypedDataList(countries, "US"))
        Assert.Equal("US", CXmlLoadProcessor01.FindTextByValueInCountryTypedDataList(countries, "미국", "TEXT", "VALUE"))
        Assert.Null(CXmlLoadProcessor01.FindTextByValueInCountryTypedDataList(countries, "XX"))
        ' A missing file gives an empty collection rather than an exception.
        Assert.Empty(processor.LoadXmlSection(processor._FilePathXmlVersionedForm & ".missing", "COUNTRY", New String() {"VALUE"}))
    End Sub

    <Fact>
    Public Sub VersionedFormFillsDefaultsForMissingAttributes()
        Dim path As String = IO.Path.GetTempFileName()
        ' Form T has versions 1 and 2, and form U is not part of the result. META A gives only
        ' NAME and CONTROL, while META B gives every attribute, with BARCODE and KORNAME blank.
        IO.File.WriteAllText(path, "<ROOT><FORM NAME=""T""><VERSION NUMBER=""1""><META NAME=""A"" CONTROL=""a"" />" &
                                   "<META NAME=""B"" CONTROL=""b"" KORNAME="" "" REQUIRED=""Y"" MAX_LENGTH=""9"" BARCODE="" "" /></VERSION>" &
                                   "<VERSION NUMBER=""2"" /></FORM><FORM NAME=""U""><VERSION NUMBER=""3"" /></FORM></ROOT>")
        Dim processor As New CXmlLoadProcessor01
        Dim form As CXml_FormVersions = processor.LoadXmlVersionedForm(path, "T")
        ' The loaded form is also kept on the processor.
        Assert.Same(form, processor._LoadedXMLFormVersionsData)
        Assert.Equal(2, form.Versions.Count)
        Dim metas As List(Of PairCollection(Of String, String)) = CType(form.Versions("1"), CXml_FormVersion).MetaControls
        ' A missing BARCODE, KORNAME, REQUIRED or MAX_LENGTH defaults to N, the NAME, N and 0
        ' respectively. A blank BARCODE also becomes N, but a blank KORNAME stays a space.
        Assert.Equal("N", metas(0).FindByKey("BARCODE")(0).Value)
        Assert.Equal("A", metas(0).FindByKey("KORNAME")(0).Value)
        Assert.Equal("N", metas(0).FindByKey("REQUIRED")(0).Value)
        Assert.Equal("0", metas(0).FindByKey("MAX_LENGTH")(0).Value)
        Assert.Equal("N", metas(1).FindByKey("BARCODE")(0).Value)
        Assert.Equal(" ", metas(1).FindByKey("KORNAME")(0).Value)
        Assert.Equal("Y", metas(1).FindByKey("REQUIRED")(0).Value)
        Assert.Equal("9", metas(1).FindByKey("MAX_LENGTH")(0).Value)
    End Sub

    <Fact>
    Public Sub LoadListKeepsValuesWhoseSavedControlTypeFitsOrIsBlank()
        Dim screen As New ucExternalPayGuaranteeIssue
        Dim processor As New CXmlLoadProcessor01
        Dim metas As List(Of PairCollection(Of String, String)) = CType(processor.LoadXmlVersionedForm(processor._FilePathXmlVersionedForm, "ucExternalPayGuaranteeIssue").Versions("1"), CXml_FormVersion).MetaControls
        ' The fourth argument is the saved control type. APPLICANT names a type other than its
        ' control's and is dropped. AMOUNT has no type and is kept, COUNTRY names a fitting type
        ' and is kept, and PARTIAL_DRAWING, whose "maybe" is no valid BOOL, is dropped.
        Dim values As New List(Of PairCollection(Of String, String)) From {
            CXml_META_VALUE.MakeMetaValue("APPLICANT", "ACME", "STRING", "System.Windows.Forms.TextBox"),
            CXml_META_VALUE.MakeMetaValue("AMOUNT", "100", "STRING", ""),
            CXml_META_VALUE.MakeMetaValue("COUNTRY", "JP", "STRING", "FENVELIX.CComboBox"),
            CXml_META_VALUE.MakeMetaValue("PARTIAL_DRAWING", "maybe", "BOOL", "")}
        Dim controls As New List(Of Object)
        For Each item As PairCollection(Of String, Object) In processor.MakeListLoadDataToCtrl(metas, values, screen)
            controls.Add(item.FindByKey("CONTROL")(0).Value)
        Next
        Assert.Equal(New Object() {"txtAmount", "cboCountry"}, controls)
        ' Without a screen to match against, nothing is kept.
        Assert.Empty(processor.MakeListLoadDataToCtrl(metas, values))
    End Sub

    <Fact>
    Public Sub SetValueToControlsFillsEachKindOfControl()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Dim picker As DateTimePicker = ScreenTests.Field(Of DateTimePicker)(screen, "dtpExpiryDate")
            ' The call returns the name of the control it filled. A DATE checks the picker and
            ' sets its value, and an empty string unchecks it.
            Assert.Equal("dtpExpiryDate", CXmlLoadProcessor01.SetValueToControls(screen, "dtpExpiryDate", New Date(2030, 1, 2), "DATE"))
            Assert.True(picker.Checked)
            Assert.Equal(New Date(2030, 1, 2), picker.Value.Date)
            CXmlLoadProcessor01.SetValueToControls(screen, "dtpExpiryDate", "", "STRING")
            Assert.False(picker.Checked)

            ' A combo value is set through SelectedValue, and a BOOL "TRUE" checks the box.
            CXmlLoadProcessor01.SetValueToControls(screen, "cboCountry", "DE", "STRING")
            Assert.Equal("DE", ScreenTests.Field(Of CComboBox)(screen, "cboCountry").SelectedValue)
            CXmlLoadProcessor01.SetValueToControls(screen, "chkPartialDrawing", "TRUE", "BOOL")
            Assert.True(ScreenTests.Field(Of CheckBox)(screen, "chkPartialDrawing").Checked)

            ' Twelve words joined by spaces make 59 characters, too long for one line. The field
            ' wraps them into ∬-separated lines of at most 35 characters, losing no letters.
            Dim text As String = String.Join(" ", Enumerable.Repeat("WORD", 12))
            CXmlLoadProcessor01.SetValueToControls(screen, "txtGuaranteeText", text, "STRING")
            Dim formatted As String = ScreenTests.Field(Of CInputTextBox)(screen, "txtGuaranteeText").FormattedText
            Assert.True(CXmlLoadProcessor01.IsValidDataStringFormat(formatted, 35))
            Assert.Equal(text.Replace(" ", ""), formatted.Replace("∬", "").Replace(" ", ""))

            ' An unknown control name gives Nothing.
            Assert.Null(CXmlLoadProcessor01.SetValueToControls(screen, "txtNowhere", "x", "STRING"))
        End Using
    End Sub

    <Fact>
    Public Sub LoadOverloadsMatchTheFormNameExactlyCaseFreeOrAnyAndPrintLoadLeavesControls()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Dim applicant As CInputTextBox = ScreenTests.Field(Of CInputTextBox)(screen, "txtApplicant")
            applicant.Text = "ACME"
            Dim values As List(Of PairCollection(Of String, String)) = screen.MakeXMLSaveData().MetaValues
            Dim path As String = IO.Path.GetTempFileName()
            ' This file stores the form name in upper case, and the second file stores a blank
            ' name.
            CXmlLoadProcessor01.SaveXMLDataFile(path, "UCEXTERNALPAYGUARANTEEISSUE", "1", values)
            Dim blankName As String = IO.Path.GetTempFileName()
            CXmlLoadProcessor01.SaveXMLDataFile(blankName, " ", "1", values)
            applicant.Text = ""

            Dim processor As New CXmlLoadProcessor01
            processor._CurrentForm = screen
            processor._FormName = "ucExternalPayGuaranteeIssue"
            processor._Version = "1"
            ' The overload without a screen finds no values in the upper-case file and writes
            ' nothing to the controls. The overload given the screen reads all 6 values and fills
            ' the applicant.
            Assert.Empty(processor.LoadXMLData(path, "ucExternalPayGuaranteeIssue", "1").MetaValues)
            Assert.Equal("", applicant.Text)
            Assert.Equal(6, processor.LoadXMLData(path, screen, "ucExternalPayGuaranteeIssue", "1").MetaValues.Count)
            Assert.Equal("ACME", applicant.Text)

            applicant.Text = ""
            ' With only a path, the blank-named file gives no values. The upper-case file loads,
            ' fills the screen, and records its path in _DataFilePath.
            Assert.Empty(processor.LoadXMLData(blankName).MetaValues)
            Assert.Equal(6, processor.LoadXMLData(path).MetaValues.Count)
            Assert.Equal("ACME", applicant.Text)
            Assert.Equal(path, processor._DataFilePath)
            ' LoadXMLDataFormName returns the name as stored, and Nothing for a missing file.
            Assert.Equal("UCEXTERNALPAYGUARANTEEISSUE", processor.LoadXMLDataFormName(path))
            Assert.Null(processor.LoadXMLDataFormName(path & ".missing"))

            applicant.Text = ""
            ' LoadPrintXMLData returns the saved values without touching the controls.
            Assert.Equal("ACME", CMetaNameValueType.FindMetaData(processor.LoadPrintXMLData(path).MetaValues, "APPLICANT").Value)
            Assert.Equal("", applicant.Text)
        End Using
    End Sub
End Class
