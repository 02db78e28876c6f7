Imports System.Drawing.Printing
Imports FENVELIX.VisUserInterfaceForm

''' <summary>
''' Data-entry screen for a guarantee issue, described by the form of the same name in
''' CONFIG/MetaControl.xml.
''' </summary>
Public Class ucExternalPayGuaranteeIssue
    Implements IUIFormStandard, ITopToolBar

    ''' <summary>
    ''' Processor holds the form name, version, loaded XML, data file path and last save data. Every
    ''' method below goes through it, so the constructor sets the name and version before any other
    ''' Processor call.
    ''' </summary>
    Private Processor As New CXmlLoadProcessor01
    ''' <summary>
    ''' Country entries are loaded once here. They fill cboCountry and later map the selected VALUE
    ''' back to its TEXT when saving.
    ''' </summary>
    Private CountryList As PairCollection(Of String, PairCollection(Of String, String))
    ''' <summary>
    ''' Filled by MakePrintDocument and read by PrintDocument_PrintPage, so a page can only be
    ''' printed after MakePrintDocument has built these lines.
    ''' </summary>
    Private PrintLines As List(Of String)

    Public Sub New()
        InitializeComponent()
        Processor._CurrentForm = Me
        Processor._FormName = "ucExternalPayGuaranteeIssue"
        Processor._Version = "1"

        ' Each COUNTRY entry comes back as a PairCollection with VALUE and TEXT pairs.
        ' FindByKey(...)(0) takes the first pair under each key.
        CountryList = Processor.LoadXmlSection(Processor._FilePathXmlVersionedForm, "COUNTRY", New String() {"VALUE", "TEXT"})
        Dim items As New List(Of CComboItem)
        For Each country As KeyValuePair(Of String, PairCollection(Of String, String)) In CountryList
            items.Add(New CComboItem(country.Value.FindByKey("VALUE")(0).Value, country.Value.FindByKey("TEXT")(0).Value))
        Next
        ' DisplayMember and ValueMember are set before DataSource so the binding picks them up
        ' from the start. The names must match CComboItem properties.
        cboCountry.DisplayMember = "TEXT"
        cboCountry.ValueMember = "VALUE"
        cboCountry.DataSource = items
    End Sub

    Private Function MetaControls() As List(Of PairCollection(Of String, String))
        ' Picks the meta controls of the version in _Version from what InitalizeFormControls loads
        ' through LoadXmlVersionedForm.
        Return CType(Processor._LoadedXMLFormVersionsData.Versions(Processor._Version), CXml_FormVersion).MetaControls
    End Function

    Public Function InitalizeFormControls() As Boolean Implements IUIFormStandard.InitalizeFormControls
        ' Loads this form's description first; SetFormControlDefaultValues then resets each
        ' described control from it.
        Processor.LoadXmlVersionedForm(Processor._FilePathXmlVersionedForm, Processor._FormName)
        Return CXmlLoadProcessor01.SetFormControlDefaultValues(Me, MetaControls())
    End Function

    Public Function MakeXMLSaveData() As CXml_META_VALUE Implements IUIFormStandard.MakeXMLSaveData
        Dim data As New CXml_META_VALUE
        data.FormName = Processor._FormName
        data.Version = Processor._Version
        ' One meta value per meta control: its NAME, the string form and type of the value read
        ' from the control named in CONTROL, and the full type name of the first control found by
        ' that name anywhere in the nested controls.
        For Each meta As PairCollection(Of String, String) In MetaControls()
            Dim control As String = meta.FindByKey("CONTROL")(0).Value
            Dim value As Object = CXmlLoadProcessor01.GetControlValues(Me, control)
            data.MetaValues.Add(CXml_META_VALUE.MakeMetaValue(meta.FindByKey("NAME")(0).Value, CXmlLoadProcessor01.GetValuetoStirng(value), CXmlLoadProcessor01.GetTypeString(value), Controls.Find(control, True)(0).GetType.FullName))
        Next
        ' Kept on Processor because OnSave calls SaveXmlData right after this.
        Processor._XMLSaveData = data
        Return data
    End Function

    Public Function LoadXMLData(ByVal FilePath As String) As CXml_META_VALUE Implements IUIFormStandard.LoadXMLData
        Return Processor.LoadXMLData(FilePath)
    End Function

    ''' <summary>
    ''' Checks done in code beside the MetaControl.xml rules: the amount is required here.
    ''' </summary>
    Public Function OnInitCheck() As Hashtable Implements IUIFormStandard.OnInitCheck
        ' Keys are meta NAMEs. Only AMOUNT is marked required ("Y"), and MAX_LENGTH is left empty
        ' for every item.
        Dim checkList As New Hashtable
        checkList.Add("APPLICANT", MakeCheckItem(CInputType.InputModeAttrName.TEXT, "N"))
        checkList.Add("GUARANTEE_TEXT", MakeCheckItem(CInputType.InputModeAttrName.MEMO, "N"))
        checkList.Add("AMOUNT", MakeCheckItem(CInputType.InputModeAttrName.CURRENCY, "Y"))
        checkList.Add("EXPIRY_DATE", MakeCheckItem(CInputType.InputModeAttrName.DATE, "N"))
        checkList.Add("COUNTRY", MakeCheckItem(CInputType.InputModeAttrName.TEXT, "N"))
        checkList.Add("PARTIAL_DRAWING", MakeCheckItem(CInputType.InputModeAttrName.TEXT, "N"))
        Return checkList
    End Function

    Private Function MakeCheckItem(ByVal mode As CInputType.InputModeAttrName, ByVal required As String) As PairCollection(Of String, String)
        Dim item As New PairCollection(Of String, String)
        item.AddItem(CInputType.CheckItemAttrName.MODE.ToString, mode.ToString)
        item.AddItem(CInputType.CheckItemAttrName.MAX_LENGTH.ToString, "")
        item.AddItem(CInputType.CheckItemAttrName.REQUIRED.ToString, required)
        Return item
    End Function

    Public Function ClearDataFileName(Optional ByVal DataFileFullPath As String = Nothing) As Boolean Implements IUIFormStandard.ClearDataFileName
        ' Called with no argument, this resets the path to Nothing, which makes MakePrintDocument
        ' save a new file before printing.
        Processor._DataFilePath = DataFileFullPath
        Return True
    End Function

    Public Function OnSave() As Boolean Implements ITopToolBar.OnSave
        MakeXMLSaveData()
        ' The callback adds COUNTRY_NAME to what SaveXmlData writes, beside the values from
        ' MakeXMLSaveData.
        Return Processor.SaveXmlData(New List(Of IUIFormStandard.MyDataAddFileSaveCallBack) From {AddressOf AddCountryName}, Text)
    End Function

    ''' <summary>
    ''' Adds the country's name to the saved file, so the printed page shows it.
    ''' </summary>
    Public Function AddCountryName(ByRef returnvalue As List(Of PairCollection(Of String, String))) As Boolean
        ' Turns the combo's selected VALUE back into its display TEXT through CountryList.
        returnvalue.Add(CXml_META_VALUE.MakeMetaValue("COUNTRY_NAME", CXmlLoadProcessor01.FindTextByValueInCountryTypedDataList(CountryList, CStr(cboCountry.SelectedValue)), "STRING"))
        Return True
    End Function

    Public Function OnErrorCheck() As Boolean Implements ITopToolBar.OnErrorCheck
        ' Runs the rules from OnInitCheck and MetaControl.xml over fresh values. MakeXMLSaveData
        ' also replaces Processor._XMLSaveData.
        Dim errors As List(Of PairCollection(Of String, String)) = CinputCheckCommon.DoCheck(OnInitCheck(), MakeXMLSaveData().MetaValues, MetaControls(), Me)
        ' Cross-check callbacks append to the same errors list, so both kinds of error show
        ' together.
        CinputCheckCommon.DoCrossCheck(New List(Of IUIFormStandard.MyCrossCheckCallBack) From {AddressOf CheckExpiryDate}, errors)
        ' Needs ParentForm to be a frmUserInterfaceForm. The list is passed on even when empty,
        ' and the result is True only when no errors were found.
        CType(ParentForm, frmUserInterfaceForm).UCBottom1.FillErrlist(errors, Me)
        Return errors.Count = 0
    End Function

    Private Function CheckExpiryDate(ByRef returnvalue As List(Of PairCollection(Of String, String))) As Boolean
        ' An unchecked picker counts as no date and is skipped. Only date parts are compared, so
        ' today's date passes.
        If dtpExpiryDate.Checked AndAlso dtpExpiryDate.Value.Date < Date.Today Then
            Dim korName As String = CXmlLoadProcessor01.FindMetaKorName(MetaControls(), "EXPIRY_DATE")
            CreateErrorList.AddErrorList(returnvalue, "EXPIRY_DATE", String.Format("{0}는(은) 오늘 이후여야 합니다.", korName), dtpExpiryDate.Name, korName, "N")
        End If
        Return True
    End Function

    Public Function OnOpen() As Boolean Implements ITopToolBar.OnOpen
        Using dialog As New OpenFileDialog
            dialog.Filter = GlobalConst.C_STRING_FILTER_WRITEONLY
            If dialog.ShowDialog() <> DialogResult.OK Then Return False
            ' Cancelling the dialog returns False; otherwise True only when the file loaded into
            ' data.
            Return LoadXMLData(dialog.FileName) IsNot Nothing
        End Using
    End Function

    Public Function OnClear() As Boolean Implements ITopToolBar.OnClear
        ' Controls go back to their defaults and the data path is cleared, so the next save or
        ' print starts a new file.
        InitalizeFormControls()
        Return ClearDataFileName()
    End Function

    Public Function OnClose() As Boolean Implements ITopToolBar.OnClose
        ParentForm.Close()
        Return True
    End Function

    Public Function OnPreview() As Boolean Implements ITopToolBar.OnPreview
        ' Nothing when the first save was cancelled or failed, or the data file could not be read.
        Dim document As PrintDocument = MakePrintDocument()
        If document Is Nothing Then Return False
        Using dialog As New PrintPreviewDialog
            dialog.Document = document
            ' The preview window takes the size of the parent window.
            dialog.Size = ParentForm.Size
            dialog.ShowDialog()
        End Using
        Return True
    End Function

    Public Overloads Function OnPrint() As Boolean Implements ITopToolBar.OnPrint
        Dim document As PrintDocument = MakePrintDocument()
        If document Is Nothing Then Return False
        document.Print()
        Return True
    End Function

    ''' <summary>
    ''' A page with one line per value of the saved data file, which is saved first when there is
    ''' none yet.
    ''' </summary>
    Public Function MakePrintDocument() As PrintDocument
        ' With no data file yet, OnSave runs first; a failed save stops here.
        If String.IsNullOrEmpty(Processor._DataFilePath) AndAlso Not OnSave() Then Return Nothing
        Dim data As CXml_META_VALUE = Processor.LoadPrintXMLData(Processor._DataFilePath)
        If data Is Nothing Then Return Nothing
        PrintLines = New List(Of String)
        For Each value As PairCollection(Of String, String) In data.MetaValues
            Dim name As String = value.FindByKey("NAME")(0).Value
            ' The label is the meta's Korean name when FindMetaKorName finds one, else the raw
            ' NAME. Saved ∬ separators become CRLF, so "A∬B" prints as two lines.
            PrintLines.Add(If(CXmlLoadProcessor01.FindMetaKorName(MetaControls(), name), name) & " : " & value.FindByKey("VALUE")(0).Value.Replace(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL, vbCrLf))
        Next
        Dim document As New PrintDocument
        document.DocumentName = Text
        AddHandler document.PrintPage, AddressOf PrintDocument_PrintPage
        Return document
    End Function

    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' The title goes at the top margin, then two font heights of space.
        Dim top As Single = e.MarginBounds.Top
        e.Graphics.DrawString(Text, Font, Brushes.Black, e.MarginBounds.Left, top)
        top += Font.GetHeight(e.Graphics) * 2
        For Each line As String In PrintLines
            ' The height is measured at margin width so wrapped lines move the next one down; 4
            ' points of gap are added after each. HasMorePages is never set, so this is one page,
            ' clipped at the bottom margin.
            Dim height As Single = e.Graphics.MeasureString(line, Font, e.MarginBounds.Width).Height
            e.Graphics.DrawString(line, Font, Brushes.Black, New RectangleF(e.MarginBounds.Left, top, e.MarginBounds.Width, e.MarginBounds.Bottom - top))
            top += height + 4
        Next
    End Sub
End Class
