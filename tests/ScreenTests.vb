<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ScreenTests

    Private Shared Function Field(Of T As Control)(ByVal screen As Control, ByVal name As String) As T
        Return CType(screen.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub WindowShowsTheScreenWithTheConfiguredRules()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Dim contents As Control = window.Controls.Find("PanelContents", True)(0)
            Assert.IsType(Of UCTop)(contents.Controls(0))
            Assert.Same(screen, contents.Controls(1))
            Dim applicant As CInputTextBox = Field(Of CInputTextBox)(screen, "txtApplicant")
            Assert.True(applicant.IsRequired)
            Assert.Equal(35, applicant.MaxLength)
            Assert.Equal(15, Field(Of VisCurrencyTextBox.CurrencyTextBox)(screen, "txtAmount").AmountLength)
            Assert.Equal("KR", Field(Of CComboBox)(screen, "cboCountry").SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub SavedDataLoadsBackIntoAFreshScreen()
        Dim screen As New ucExternalPayGuaranteeIssue
        Using window As New frmUserInterfaceForm(screen)
            window.Show()
            Field(Of CInputTextBox)(screen, "txtApplicant").Text = "KOREA TRADE CO"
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
                Assert.Equal("1,234,567.5", Field(Of VisCurrencyTextBox.CurrencyTextBox)(fresh, "txtAmount").Text)
                Assert.True(Field(Of DateTimePicker)(fresh, "dtpExpiryDate").Checked)
                Assert.Equal(New Date(2030, 3, 31), Field(Of DateTimePicker)(fresh, "dtpExpiryDate").Value.Date)
                Assert.Equal("JP", Field(Of CComboBox)(fresh, "cboCountry").SelectedValue)
                Assert.True(Field(Of CheckBox)(fresh, "chkPartialDrawing").Checked)
            End Using
        End Using
    End Sub
End Class
