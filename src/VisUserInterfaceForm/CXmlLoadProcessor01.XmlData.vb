' Loads and saves form data as XML, moving values between named WinForms controls and files. A
' master metacontrol file lists, per form and version, META entries that name each logical item
' and its control; a data file holds FORM NAME, VERSION NUMBER and META_VALUE entries with NAME,
' VALUE, TYPE and CTRL_TYPE. Loading reads the metacontrol entries first (LoadXmlVersionedForm
' also stores them in _LoadedXMLFormVersionsData), pairs them by NAME with the saved values,
' converts each value by its TYPE and writes it into the matching control. SaveXMLDataFile writes
' a META_VALUE list in the same layout, and GetValuetoStirng and GetTypeString produce the VALUE
' and TYPE strings that GetValueMetaValue parses back.
Imports System.Xml
Imports System.Text
Imports System.IO

Imports fx = FENVELIX


Namespace VisUserInterfaceForm
Partial Public Class CXmlLoadProcessor01

	''' <summary>
	''' Navigator and document of the last file read by LoadXmlSection or LoadXmlVersionedForm; each
	''' of those calls replaces them, and LoadXMLDataFormName clears both.
	''' </summary>
	Dim XpathNavi As XPath.XPathNavigator
	Dim XpathDoc As XPath.XPathDocument

	''' <summary>
	''' Builds the default metacontrol file path from the configuration folder that DirectoryManager
	''' gives for the running product name. The LoadXMLData overloads rebuild the same path
	''' expression themselves, so changing _FilePathXmlVersionedForm does not redirect them.
	''' </summary>
	Public Sub New()
		Dim DirMan As New DirectoryManager
		DirMan.ProgramName = System.Windows.Forms.Application.ProductName

		FilePathXmlVersionedForm = DirMan.CONFIG & "\" & GlobalConst.C_FILE_METACONTROL
		DirMan = Nothing

	End Sub

	''' <summary>
	''' Values that SaveXmlData writes; entries that save callbacks append stay in its MetaValues
	''' list after the call.
	''' </summary>
	Private XMLSaveData As New CXml_META_VALUE
	Private FormName As String = ""
	Private Version As String = ""
	''' <summary>
	''' Set by every LoadXmlVersionedForm call, even when the file is missing (it then holds an
	''' empty result). The LoadXMLData overloads index it by the program version when they build the
	''' list of values to apply, and they call LoadXmlVersionedForm themselves first, so it always
	''' belongs to the form being loaded at that point.
	''' </summary>
	Private LoadedXMLFormVersionsData As CXml_FormVersions
	Public Property _XMLSaveData() As CXml_META_VALUE
	Get
		Return XMLSaveData
	End Get
	Set(ByVal value As CXml_META_VALUE)
		XMLSaveData = value
	End Set
	End Property

	Public Property _FilePathXmlVersionedForm() As String
	Get
		Return FilePathXmlVersionedForm
	End Get
	Set(ByVal value As String)
		FilePathXmlVersionedForm = value
	End Set
	End Property

	Public Property _LoadedXMLFormVersionsData() As CXml_FormVersions
	Get
		Return LoadedXMLFormVersionsData
	End Get
	Set(ByVal value As CXml_FormVersions)
	LoadedXMLFormVersionsData = value
	End Set
	End Property

	''' <summary>
	''' Target control tree for the one-argument LoadXMLData overload; the four-argument overload
	''' takes its own control instead.
	''' </summary>
	Private CurrentUserControlForm As UserControl
	Public Property _CurrentForm() As UserControl
	Get
		Return CurrentUserControlForm
	End Get
	Set(ByVal value As UserControl)
		CurrentUserControlForm = value
	End Set
	End Property

	''' <summary>
	''' FormName and Version select the metacontrol entries in the one-argument LoadXMLData, and
	''' SaveXmlData writes them into the file.
	''' </summary>
	Public Property _FormName() As String
	Get
		Return FormName
	End Get
	Set(ByVal value As String)
		FormName = value
	End Set
	End Property

	Public Property _Version() As String
	Get
		Return Version
	End Get
	Set(ByVal value As String)
		Version = value
	End Set
	End Property

	''' <summary>
	''' Last file loaded or saved. SaveXmlData uses it to prefill the save dialog and updates it
	''' after choosing a file. Of the loaders, only the one-argument LoadXMLData sets it.
	''' </summary>
	Private DataFilePath As String = ""
	Public Property _DataFilePath() As String
	Get
		Return DataFilePath
	End Get
	Set(ByVal value As String)
		DataFilePath = value
	End Set
	End Property

	Private FilePathXmlVersionedForm As String = ""

	''' <summary>
	''' Loads the whole file into a read-only XPath document. DTDs are skipped instead of processed
	''' and no resolver is set, so parsing fetches no external resource. The reader is disposed once
	''' the document is built, because XPathDocument holds the loaded content in memory.
	''' </summary>
	Private Shared Function CreateSafeXPathDocument(ByVal FilePath As String) As XPath.XPathDocument
		Dim ReaderSettings As New XmlReaderSettings
		ReaderSettings.DtdProcessing = DtdProcessing.Ignore
		ReaderSettings.XmlResolver = Nothing
		Using Reader As XmlReader = XmlReader.Create(FilePath, ReaderSettings)
			Return New XPath.XPathDocument(Reader)
		End Using
	End Function

	''' <summary>
	''' Reads every child element of /ROOT/SectionName and returns, per child, its element name
	''' paired with the values of the requested attributes; an attribute the child lacks reads as an
	''' empty string. Example: with attNames {"VALUE","TEXT"}, &lt;ITEM VALUE="1" TEXT="One"/&gt;
	''' gives ("ITEM", {VALUE:"1", TEXT:"One"}). A missing file gives an empty collection, and any
	''' error is logged, shown in a message box and rethrown.
	''' </summary>
	Public Function LoadXmlSection(ByVal FilePath As String, ByVal SectionName As String, ByVal attNames() As String) As PairCollection(Of String, PairCollection(Of String, String))
		Dim ReturnListData As New PairCollection(Of String, PairCollection(Of String, String))

		Try
			If IO.File.Exists(FilePath) Then

				XpathDoc = CreateSafeXPathDocument(FilePath)
				XpathNavi = XpathDoc.CreateNavigator()
				Dim [nameSpace] As New XmlNamespaceManager(XpathNavi.NameTable)
				[nameSpace].AddNamespace(SectionName, "")
				Dim itr As XPath.XPathNodeIterator
				' SectionName is pasted into the path as text, so it must be a plain element name;
				' the prefix registered above does not occur in the expression.
				itr = XpathNavi.Select("/ROOT/" & SectionName & "/*", [nameSpace])
				While itr.MoveNext = True
					Dim TempNameCollection As New PairCollection(Of String, String)
					For Each attValue As String In attNames
						TempNameCollection.AddItem(attValue, itr.Current.GetAttribute(attValue, ""))
					Next
					ReturnListData.AddItem(itr.Current.Name, TempNameCollection)
				End While
			End If
		Catch e As Exception
			VisLogger01.Log("CXmlLoadProcessor01", e.Message)
			MessageBox.Show(e.Message)
			Throw e
		End Try

		Return ReturnListData
	End Function

	''' <summary>
	''' Scans in insertion order and returns the TargetAttName value of the first entry whose
	''' QueryAttName value equals QueryValue, or Nothing when no entry matches. It suits lists from
	''' LoadXmlSection: the entry {VALUE:"1", TEXT:"One"} with QueryValue "1" gives "One". A
	''' matching entry that has no target attribute is passed over, and the scan goes on.
	''' </summary>
	Public Shared Function FindTextByValueInCountryTypedDataList(ByVal listData As PairCollection(Of String, PairCollection(Of String, String)),ByVal QueryValue As String,Optional ByVal QueryAttName As String = "VALUE",Optional ByVal TargetAttName As String = "TEXT") As String
		Dim ReturnValue As String = Nothing

		For Each itemKV As KeyValuePair(Of String, PairCollection(Of String, String)) In listData
			Dim TempValueData As List(Of KeyValuePair(Of String, String)) = itemKV.Value.FindByKey(QueryAttName)
			If IsNothing(TempValueData) = False And TempValueData.Count > 0 And TempValueData(0).Value = QueryValue Then
				Dim ResultQuery As List(Of KeyValuePair(Of String, String)) = itemKV.Value.FindByKey(TargetAttName)
				If ResultQuery.Count > 0 Then
					ReturnValue = ResultQuery(0).Value
					Return ReturnValue
				End If
			End If
		Next

		Return ReturnValue
	End Function

	''' <summary>
	''' Builds the versions of one form from the metacontrol file. Each VERSION under the FORM whose
	''' NAME equals FormName becomes a CXml_FormVersion keyed by its NUMBER, with one attribute
	''' collection per META child. The result is stored in _LoadedXMLFormVersionsData before
	''' returning. A missing file yields an object with no FormName and no versions, and XML or
	''' other errors are shown and rethrown.
	''' </summary>
	Public Function LoadXmlVersionedForm(ByVal FilePath As String, ByVal FormName As String) As CXml_FormVersions
		Dim ReturnListData As New CXml_FormVersions

		Try
			If File.Exists(FilePath) Then

				XpathDoc = CreateSafeXPathDocument(FilePath)
				XpathNavi = XpathDoc.CreateNavigator()
				ReturnListData.FormName = FormName
				Dim [nameSpace] As New XmlNamespaceManager(XpathNavi.NameTable)
				[nameSpace].AddNamespace("FORM", "")
				Dim itr As XPath.XPathNodeIterator
				' The NAME match is exact and case-sensitive. If several FORM elements match, the
				' loop below puts the versions of all of them into one result.
				itr = XpathNavi.Select("//ROOT/FORM[@NAME='" & FormName & "']", [nameSpace])

				' A form that is not found only gets a warning and a log line; the loop below then
				' runs zero times, and an empty version set is returned and stored.
				If itr.Count > 0 Then

				Else
					MessageBox.Show("메타 설정 파일에서 오류가 발생하였습니다." & vbCrLf & vbCrLf & "관리자에게 문의 하십시오.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Stop)
					VisLogger01.Log(_FormName & " : InitalizeFormControls", "설정 파일 (MetaControl.xml)에 해당 데이터 없음")
				End If

				For Each xpn As XPath.XPathNavigator In itr

					Dim versionNodes As XPath.XPathNodeIterator = xpn.SelectChildren("VERSION", "")
					For Each versionXpn As XPath.XPathNavigator In versionNodes
						Dim NewVersion As New CXml_FormVersion
						Dim ThisVersion As String = versionXpn.GetAttribute("NUMBER", "")
						NewVersion.Version = ThisVersion
						' Each META element is re-parsed into its own XmlDocument so its
						' attributes can be read by name through XmlNode.Attributes.
						Dim MetaItr As XPath.XPathNodeIterator = versionXpn.Select("META", [nameSpace])
						While MetaItr.MoveNext = True
							Dim xmlpnv As New XmlDocument
							xmlpnv.InnerXml = MetaItr.Current.OuterXml
							Dim MetaNode As XmlNode = xmlpnv.ChildNodes(0)
							' NAME and CONTROL are required. A META that lacks either makes .Value
							' run on Nothing, and that ends the whole load through the outer
							' handler.
							Dim Name As String = MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.NAME)).Value
							Dim Hash As New PairCollection(Of String, String)
							Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.NAME), Name)

							Dim Control As String = MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.CONTROL)).Value
							Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.CONTROL), Control)

							' Optional attributes get defaults, so every entry carries all six
							' keys. A missing or blank BARCODE or REQUIRED becomes "N", and a
							' missing or blank MAX_LENGTH becomes "0". A missing KORNAME falls
							' back to the NAME value, while a blank one is kept as given. Example:
							' <META NAME="A" CONTROL="txtA"/> yields NAME=A, CONTROL=txtA,
							' BARCODE=N, KORNAME=A, REQUIRED=N, MAX_LENGTH=0.
							If Not IsNothing(MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.BARCODE))) = True Then
								Dim barcode As String = MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.BARCODE)).Value
								If Trim(barcode).Length > 0 Then
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.BARCODE), barcode)
								Else
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.BARCODE), "N")
								End If
							Else
								Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.BARCODE), "N")
							End If
							If Not IsNothing(MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.KORNAME))) = True Then
								Dim korname As String = MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.KORNAME)).Value
								If Trim(korname).Length > 0 Then
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.KORNAME), korname)
								Else
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.KORNAME), korname)
								End If
							Else
								Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.KORNAME), Name)
							End If


							If Not IsNothing(MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED))) = True Then
								Dim required As String = MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED)).Value
								If Trim(required).Length > 0 Then
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED), required)
								Else
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED), "N")
								End If
							Else
								Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED), "N")
							End If

							If Not IsNothing(MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH))) = True Then
								Dim max_len As String = MetaNode.Attributes(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH)).Value
								If Trim(max_len).Length > 0 Then
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH), max_len)
								Else
									Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH), "0")
								End If
							Else
								Hash.AddItem(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH), "0")
							End If
							NewVersion.MetaControls.Add(Hash)
						End While
						If IsNothing(NewVersion) = False Then
							' Each version is stored under its NUMBER text, so lookups must use
							' the same string; "1.0" and "1" are different keys.
							ReturnListData.Versions.Add(NewVersion.Version, NewVersion)
						End If
					Next
				Next
			End If
			Me._LoadedXMLFormVersionsData = ReturnListData
		Catch XmlEx As XmlException
			MessageBox.Show(XmlEx.Message)
			Throw XmlEx
		Catch e As Exception
			MessageBox.Show(e.Message)
			Throw e
		End Try
		Return ReturnListData
	End Function

	''' <summary>
	''' Returns the CONTROL of the first metacontrol entry whose NAME equals MetaName, or Nothing
	''' when none does. Entries built by LoadXmlVersionedForm always carry CONTROL, so a match can
	''' always read it.
	''' </summary>
	Public Shared Function FindMetaControlName(ByVal MetaControls As List(Of PairCollection(Of String, String)) ,ByVal MetaName As String) As String
		Dim ReturnValue As String = Nothing

		For Each item As PairCollection(Of String, String) In MetaControls
			Dim TempDataValue As List(Of KeyValuePair(Of String, String)) = item.FindByKey("NAME")
			If IsNothing(TempDataValue) = False And TempDataValue.Count > 0 Then
				If TempDataValue(0).Value = MetaName Then
					ReturnValue = item.FindByKey("CONTROL")(0).Value
					Return ReturnValue
				End If
			End If
		Next

		Return ReturnValue
	End Function

	''' <summary>
	''' Works like FindMetaControlName but returns KORNAME; LoadXmlVersionedForm fills that key with
	''' the NAME value when the attribute is absent.
	''' </summary>
	Public Shared Function FindMetaKorName(ByVal MetaControls As List(Of PairCollection(Of String, String)) ,ByVal MetaName As String) As String
		Dim ReturnValue As String = Nothing

		For Each item As PairCollection(Of String, String) In MetaControls
			Dim TempDataValue As List(Of KeyValuePair(Of String, String)) = item.FindByKey("NAME")
			If IsNothing(TempDataValue) = False And TempDataValue.Count > 0 Then
				If TempDataValue(0).Value = MetaName Then
					ReturnValue = item.FindByKey("KORNAME")(0).Value
					Return ReturnValue
				End If
			End If
		Next

		Return ReturnValue
	End Function

	''' <summary>
	''' Reads a saved data file into a CXml_META_VALUE without touching any control. It finds
	''' elements by position, not by name: the first child of ROOT supplies NAME, the first child of
	''' FORM supplies NUMBER, and every META_VALUE child of VERSION becomes one value. A blank NAME
	''' returns the empty object, and a blank NUMBER returns it with only FormName set. An XML error
	''' is logged and returns what was read so far; any other error returns Nothing.
	''' </summary>
	Public Function LoadPrintXMLData(ByVal FilePath As String) As CXml_META_VALUE
		Dim ret As New CXml_META_VALUE

		Try
			Dim xpn As XPath.XPathNavigator
			Dim xmlpn As XPath.XPathDocument
			If File.Exists(FilePath) Then

				xmlpn = CreateSafeXPathDocument(FilePath)
				xpn = xmlpn.CreateNavigator()
				Dim [nameSpace] As New XmlNamespaceManager(xpn.NameTable)
				Dim itr As XPath.XPathNodeIterator
				itr = xpn.Select("//ROOT/*", [nameSpace])
				itr.MoveNext()

				' Loading goes on only for a NAME with at least one non-space character;
				' GetAttribute returns an empty string, not Nothing, for an absent attribute.
				If IsNothing(itr.Current.GetAttribute("NAME", "")) = False And itr.Current.GetAttribute("NAME", "").Trim.Length > 0 And String.IsNullOrEmpty(itr.Current.GetAttribute("NAME", "")) = False Then
				Else
					Return ret
				End If

				ret.FormName = itr.Current.GetAttribute("NAME", "")
				itr = xpn.Select("//ROOT/FORM/*", [nameSpace])
				itr.MoveNext()

				If IsNothing(itr.Current.GetAttribute("NUMBER", "")) = False And itr.Current.GetAttribute("NUMBER", "").Trim.Length > 0 And String.IsNullOrEmpty(itr.Current.GetAttribute("NUMBER", "")) = False Then
					ret.Version = itr.Current.GetAttribute("NUMBER", "")

					itr = xpn.Select("//ROOT/FORM/VERSION/*", [nameSpace])

					Dim TempItemName As String = ""
					Dim TempItemValue As String = ""
					Dim TempItemType As String = ""
					Dim TempLoadedControlType As String = ""

					While itr.MoveNext = True
						If itr.Current.Name = "META_VALUE" Then

							TempItemName = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME), "")
							TempItemValue = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE), "")
							TempItemType = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE), "")
							TempLoadedControlType = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE), "")

							ret.MetaValues.Add(CXml_META_VALUE.MakeMetaValue(TempItemName, TempItemValue, TempItemType, TempLoadedControlType))
						End If
						' Pumps pending window messages after each element so the UI keeps
						' responding while a long file is read.
						Application.DoEvents()
					End While

				End If
			End If

		Catch XmlEx As XmlException
			VisLogger01.WriteException(XmlEx)
		Catch e As Exception
			ret = Nothing
			Return ret
		End Try

		Return ret
	End Function

	''' <summary>
	''' Loads a data file into the controls of _CurrentForm using the instance's _FormName and
	''' _Version, and records FilePath in _DataFilePath. The steps run in a fixed order: load the
	''' form's metacontrol versions (which also sets _LoadedXMLFormVersionsData), read the file's
	''' FORM NAME, VERSION NUMBER and META_VALUE entries, pair them with the program version's
	''' metacontrol entries, then push each value into its control. The file's NAME is only checked
	''' for being non-blank here; it is not compared with _FormName.
	''' </summary>
	Public Function LoadXMLData(ByVal FilePath As String) As CXml_META_VALUE
		Dim TempXMLFileData As New CXml_META_VALUE

		Try
			Dim dirMan As New DirectoryManager
			dirMan.ProgramName = System.Windows.Forms.Application.ProductName

			' Master Metacontrol Loading

			Dim ListOfVersionedForm As CXml_FormVersions = LoadXmlVersionedForm(dirMan.CONFIG & "\" & GlobalConst.C_FILE_METACONTROL, FormName)
			' Stays Nothing when the metacontrol file has no entry for the program version; the
			' item-count check at the end is then skipped.
			Dim FormVersion As CXml_FormVersion = Nothing

			If ListOfVersionedForm.Versions.Contains(Version) Then
				FormVersion = ListOfVersionedForm.Versions(Version)
			Else
			End If

			Dim xpn As XPath.XPathNavigator
			Dim xmlpn As XPath.XPathDocument
			If File.Exists(FilePath) Then

				xmlpn = CreateSafeXPathDocument(FilePath)
				xpn = xmlpn.CreateNavigator()
				Dim [nameSpace] As New XmlNamespaceManager(xpn.NameTable)
				Dim itr As XPath.XPathNodeIterator
				itr = xpn.Select("//ROOT/*", [nameSpace])
				' MoveNext must run before Current points at the first match. The first child of
				' ROOT is the FORM element that SaveXMLDataFile writes.
				itr.MoveNext()

				If IsNothing(itr.Current.GetAttribute("NAME", "")) = False And itr.Current.GetAttribute("NAME", "").Trim.Length > 0 And String.IsNullOrEmpty(itr.Current.GetAttribute("NAME", "")) = False Then
				Else
					Return TempXMLFileData
				End If

				TempXMLFileData.FormName = itr.Current.GetAttribute("NAME", "")
				itr = xpn.Select("//ROOT/FORM/*", [nameSpace])
				itr.MoveNext()

				If IsNothing(itr.Current.GetAttribute("NUMBER", "")) = False And itr.Current.GetAttribute("NUMBER", "").Trim.Length > 0 And String.IsNullOrEmpty(itr.Current.GetAttribute("NUMBER", "")) = False Then
					TempXMLFileData.Version = itr.Current.GetAttribute("NUMBER", "")

					' Example: program version "1.2" and file version "1.10" differ as strings,
					' and Val gives 1.2 > 1.1, so the warning about a file from an earlier program
					' appears. For "2" against "2.0" Val gives equal numbers, so the update
					' warning appears instead.
					If TempXMLFileData.Version = Version Then
					Else
						' The version numbers are compared as numbers. Either branch only warns,
						' and loading continues with the file's values.
						If Val(Version) > Val(TempXMLFileData.Version) Then
							MessageBox.Show("이전 프로그램에서 작성된 데이타 파일 입니다." & vbCrLf & vbCrLf & "읽어온 데이타를 반드시 확인 하십시오. ", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Else
							MessageBox.Show("최신 버전으로 프로그램을 업데이트 하십시오.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						End If

					End If

					' This iterator counts every element child of VERSION, but only META_VALUE
					' elements are collected; the count is used again below.
					itr = xpn.Select("//ROOT/FORM/VERSION/*", [nameSpace])

					While itr.MoveNext = True
						If itr.Current.Name = "META_VALUE" Then

							Dim TempItemName As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME), "")
							Dim TempItemValue As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE), "")
							Dim TempItemType As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE), "")
							Dim TempLoadedControlType As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE), "")

							TempXMLFileData.MetaValues.Add(CXml_META_VALUE.MakeMetaValue(TempItemName, TempItemValue, TempItemType, TempLoadedControlType))
						Else
						End If

					End While

					' The list is built from the metacontrol entries of the program version, not
					' the file's version, so items the current metacontrol file does not list are
					' never applied. SetValueToControls returns the control name for each value it
					' handled, and Nothing when the control is missing, the value is Nothing, a
					' date is out of range or the write throws.
					ListLoadDataToCtrl = MakeListLoadDataToCtrl(CType(LoadedXMLFormVersionsData.Versions(Version), CXml_FormVersion).MetaControls, TempXMLFileData.MetaValues, Me.CurrentUserControlForm)
					Dim RemaindMetas As New List(Of String)
					For Each LoadItem As PairCollection(Of String, Object) In ListLoadDataToCtrl
						Dim ReturnMetaValue As String = Nothing
						ReturnMetaValue = SetValueToControls(Me.CurrentUserControlForm, CStr(LoadItem.FindByKey("CONTROL")(0).Value), LoadItem.FindByKey("VALUE")(0).Value, CStr(LoadItem.FindByKey("TYPE")(0).Value))
						If IsNothing(ReturnMetaValue) = False Then
							RemaindMetas.Add(ReturnMetaValue)
						End If
					Next

					Me._DataFilePath = FilePath

					If RemaindMetas.Count = 0 Then
						' An empty result means no value reached any control; it is only logged.
						VisLogger01.Log("CXmlLoadProcessor01:LoadXMLData", "btnXMLLoadData_Click 에서 논리 에러 발생")
					End If
					' When the file and program versions match, a warning appears if the number of
					' metacontrol entries differs from the number of elements under VERSION;
					' itr.Count gives the full match count even after iteration has ended.
					If IsNothing(FormVersion) = False Then
						If FormVersion.Version = TempXMLFileData.Version Then
							If FormVersion.MetaControls.Count <> itr.Count Then
								MessageBox.Show("입력된 항목에 대해서 반드시 확인해주시기 바랍니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
							End If
						End If
					End If
				Else
					' A blank VERSION NUMBER returns the object with only FormName set and leaves
					' the controls untouched.
					Return TempXMLFileData
				End If
			End If

		Catch XmlEx As XmlException
			' A malformed file is logged, and the object read so far is returned; other failures
			' return Nothing.
			VisLogger01.WriteException(XmlEx)
		Catch e As Exception
			TempXMLFileData = Nothing
			Return TempXMLFileData
		End Try

		Return TempXMLFileData

	End Function

	''' <summary>
	''' Works like the one-argument overload but takes the form name and version as arguments, and
	''' the file's FORM NAME must equal FormName exactly (case-sensitive), or else the empty object
	''' is returned. It still writes into _CurrentForm, does not update _DataFilePath, and returns
	''' Nothing after any XML or other error, both of which are logged.
	''' </summary>
	Public Function LoadXMLData(ByVal FilePath As String, ByVal FormName As String, ByVal Version As String) As CXml_META_VALUE
		Dim TempXMLFileData As New CXml_META_VALUE

		Try
			Dim dirMan As New DirectoryManager
			dirMan.ProgramName = System.Windows.Forms.Application.ProductName

			' Master Metacontrol Loading

			Dim ListOfVersionedForm As CXml_FormVersions = LoadXmlVersionedForm(dirMan.CONFIG & "\" & GlobalConst.C_FILE_METACONTROL, FormName)
			Dim FormVersion As CXml_FormVersion = Nothing

			If ListOfVersionedForm.Versions.Contains(Version) Then
				FormVersion = ListOfVersionedForm.Versions(Version)
			Else
			End If

			Dim xpn As XPath.XPathNavigator
			Dim xmlpn As XPath.XPathDocument
			If File.Exists(FilePath) Then

				xmlpn = CreateSafeXPathDocument(FilePath)
				xpn = xmlpn.CreateNavigator()
				Dim [nameSpace] As New XmlNamespaceManager(xpn.NameTable)
				Dim itr As XPath.XPathNodeIterator
				itr = xpn.Select("//ROOT/*", [nameSpace])
				itr.MoveNext()

				If itr.Current.GetAttribute("NAME", "") = FormName Then
				Else
					Return TempXMLFileData
				End If

				TempXMLFileData.FormName = itr.Current.GetAttribute("NAME", "")
				itr = xpn.Select("//ROOT/FORM/*", [nameSpace])
				itr.MoveNext()

				If IsNothing(itr.Current.GetAttribute("NUMBER", "")) = False And String.IsNullOrEmpty(itr.Current.GetAttribute("NUMBER", "").Trim) = False Then
					TempXMLFileData.Version = itr.Current.GetAttribute("NUMBER", "")

					If TempXMLFileData.Version = Version Then
					Else
						' Same numeric comparison as in the first overload; both branches only
						' warn.
						If Val(Version) > Val(TempXMLFileData.Version) Then
							MessageBox.Show("이전 프로그램에서 작성된 데이타 파일 입니다." & vbCrLf & vbCrLf & "읽어온 데이타를 반드시 확인 하십시오. ", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Else
							MessageBox.Show("최신 버전으로 프로그램을 업데이트 하십시오.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						End If

					End If

					itr = xpn.Select("//ROOT/FORM/VERSION/*", [nameSpace])

					While itr.MoveNext = True
						If itr.Current.Name = "META_VALUE" Then

							Dim TempItemName As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME), "")
							Dim TempItemValue As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE), "")
							Dim TempItemType As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE), "")
							Dim TempLoadedControlType As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE), "")

							TempXMLFileData.MetaValues.Add(CXml_META_VALUE.MakeMetaValue(TempItemName, TempItemValue, TempItemType, TempLoadedControlType))
						Else
						End If

					End While

					' Indexed by the Version argument, so the applied values follow that version's
					' metacontrol entries rather than the file's version.
					ListLoadDataToCtrl = MakeListLoadDataToCtrl(CType(LoadedXMLFormVersionsData.Versions(Version), CXml_FormVersion).MetaControls, TempXMLFileData.MetaValues, Me.CurrentUserControlForm)
					Dim RemaindMetas As New List(Of String)
					For Each LoadItem As PairCollection(Of String, Object) In ListLoadDataToCtrl
						Dim ReturnMetaValue As String = Nothing
						ReturnMetaValue = SetValueToControls(Me.CurrentUserControlForm, CStr(LoadItem.FindByKey("CONTROL")(0).Value), LoadItem.FindByKey("VALUE")(0).Value, CStr(LoadItem.FindByKey("TYPE")(0).Value))
						If IsNothing(ReturnMetaValue) = False Then
							RemaindMetas.Add(ReturnMetaValue)
						End If
					Next

					If RemaindMetas.Count = 0 Then
						VisLogger01.Log("CXmlLoadProcessor01:LoadXMLData", "btnXMLLoadData_Click 에서 논리 에러 발생")
					End If
					If IsNothing(FormVersion) = False Then
						If FormVersion.Version = TempXMLFileData.Version Then
							If FormVersion.MetaControls.Count <> itr.Count Then
								MessageBox.Show("입력된 항목에 대해서 반드시 확인해주시기 바랍니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
							End If
						End If
					End If
				Else
					Return TempXMLFileData
				End If
			End If

		Catch XmlEx As XmlException
			VisLogger01.WriteException(XmlEx)
			TempXMLFileData = Nothing
		Catch e As Exception
			VisLogger01.WriteException(e)
			TempXMLFileData = Nothing
			Return TempXMLFileData
		End Try

		Return TempXMLFileData

	End Function

	''' <summary>
	''' Variant that also takes the target control, so it fills the given UserControl instead of
	''' _CurrentForm when both building and applying the list. The form name check ignores case: a
	''' file named "orderform" matches FormName "OrderForm". Like the three-argument overload, it
	''' leaves _DataFilePath unchanged and returns Nothing after any error.
	''' </summary>
	Public Function LoadXMLData(ByVal FilePath As String, ByVal CurrentUserControlForm As UserControl, ByVal FormName As String, ByVal Version As String) As CXml_META_VALUE
		Dim TempXMLFileData As New CXml_META_VALUE

		Try
			Dim dirMan As New DirectoryManager
			dirMan.ProgramName = System.Windows.Forms.Application.ProductName

			' Master Metacontrol Loading

			Dim ListOfVersionedForm As CXml_FormVersions = LoadXmlVersionedForm(dirMan.CONFIG & "\" & GlobalConst.C_FILE_METACONTROL, FormName)
			Dim FormVersion As CXml_FormVersion = Nothing

			If ListOfVersionedForm.Versions.Contains(Version) Then
				FormVersion = ListOfVersionedForm.Versions(Version)
			Else
			End If

			Dim xpn As XPath.XPathNavigator
			Dim xmlpn As XPath.XPathDocument
			If File.Exists(FilePath) Then

				xmlpn = CreateSafeXPathDocument(FilePath)
				xpn = xmlpn.CreateNavigator()
				Dim [nameSpace] As New XmlNamespaceManager(xpn.NameTable)
				Dim itr As XPath.XPathNodeIterator
				itr = xpn.Select("//ROOT/*", [nameSpace])
				itr.MoveNext()

				If itr.Current.GetAttribute("NAME", "").ToUpper = FormName.ToUpper Then
				Else
					Return TempXMLFileData
				End If

				TempXMLFileData.FormName = itr.Current.GetAttribute("NAME", "")
				itr = xpn.Select("//ROOT/FORM/*", [nameSpace])
				itr.MoveNext()

				' Only an empty or missing NUMBER stops the load here; unlike the other overloads,
				' a NUMBER made of spaces passes.
				If String.IsNullOrEmpty(itr.Current.GetAttribute("NUMBER", "")) = False Then
					TempXMLFileData.Version = itr.Current.GetAttribute("NUMBER", "")

					If TempXMLFileData.Version = Version Then
					Else
						If Val(Version) > Val(TempXMLFileData.Version) Then
							MessageBox.Show("이전 프로그램에서 작성된 데이타 파일 입니다." & vbCrLf & vbCrLf & "읽어온 데이타를 반드시 확인 하십시오. ", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Else
							MessageBox.Show("최신 버전으로 프로그램을 업데이트 하십시오.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						End If

					End If

					itr = xpn.Select("//ROOT/FORM/VERSION/*", [nameSpace])

					While itr.MoveNext = True
						If itr.Current.Name = "META_VALUE" Then

							Dim TempItemName As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME), "")
							Dim TempItemValue As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE), "")
							Dim TempItemType As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE), "")
							Dim TempLoadedControlType As String = itr.Current.GetAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE), "")

							TempXMLFileData.MetaValues.Add(CXml_META_VALUE.MakeMetaValue(TempItemName, TempItemValue, TempItemType, TempLoadedControlType))
						Else
						End If

					End While

					ListLoadDataToCtrl = MakeListLoadDataToCtrl(CType(LoadedXMLFormVersionsData.Versions(Version), CXml_FormVersion).MetaControls, TempXMLFileData.MetaValues, CurrentUserControlForm)
					Dim RemaindMetas As New List(Of String)
					For Each LoadItem As PairCollection(Of String, Object) In ListLoadDataToCtrl
						Dim ReturnMetaValue As String = Nothing
						ReturnMetaValue = SetValueToControls(CurrentUserControlForm, CStr(LoadItem.FindByKey("CONTROL")(0).Value), LoadItem.FindByKey("VALUE")(0).Value, CStr(LoadItem.FindByKey("TYPE")(0).Value))
						If IsNothing(ReturnMetaValue) = False Then
							RemaindMetas.Add(ReturnMetaValue)
						End If
					Next

					If RemaindMetas.Count = 0 Then
						VisLogger01.Log("CXmlLoadProcessor01:LoadXMLData", "btnXMLLoadData_Click 에서 논리 에러 발생")
					End If
					If IsNothing(FormVersion) = False Then
						If FormVersion.Version = TempXMLFileData.Version Then
							If FormVersion.MetaControls.Count <> itr.Count Then
								MessageBox.Show("입력된 항목에 대해서 반드시 확인해주시기 바랍니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
							End If
						End If
					End If
				Else
					Return TempXMLFileData
				End If
			End If

		Catch XmlEx As XmlException
			VisLogger01.WriteException(XmlEx)
			TempXMLFileData = Nothing
		Catch e As Exception
			VisLogger01.WriteException(e)
			TempXMLFileData = Nothing
			Return TempXMLFileData

		End Try

		Return TempXMLFileData

	End Function

	''' <summary>
	''' Turns a control value into the text stored in VALUE. A Boolean becomes "TRUE" or "FALSE", a
	''' Date becomes "yyyy-MM-dd" with the time dropped, Integer and Double use ToString, and
	''' Nothing becomes "". GetValueMetaValue parses these forms back; for example, 10 Jan 2013
	''' becomes "2013-01-10" and reads back as the same date. Any other type is logged and gives
	''' Nothing.
	''' </summary>
	Public Shared Function GetValuetoStirng(ByVal val As Object) As String

		Dim ReturnValue As String = Nothing
		If TypeOf (val) Is Boolean Then

			If CBool(val) Then
				ReturnValue = "TRUE"
			Else
				ReturnValue = "FALSE"
			End If
		ElseIf TypeOf (val) Is Integer Then
			ReturnValue = val.ToString
		ElseIf TypeOf (val) Is String Then
			ReturnValue = CStr(val)
		ElseIf TypeOf (val) Is DateTime Then
			ReturnValue = CDate(val).ToString("yyyy-MM-dd")
		ElseIf TypeOf (val) Is Double Then
			ReturnValue = CDbl(val).ToString
		ElseIf IsNothing(val) = True Then
			ReturnValue = ""
		Else
			VisLogger01.Log("GetValuetoStirng 함수", "구현안됨")
		End If

		Return ReturnValue

	End Function

	''' <summary>
	''' Gives the TYPE tag saved next to each value, one of the tags GetValueMetaValue accepts:
	''' BOOL, INTEGER, STRING, DATE or DOUBLE. Nothing is tagged "STRING", so together with
	''' GetValuetoStirng it comes back as an empty string. Other types are logged and give Nothing.
	''' </summary>
	Public Shared Function GetTypeString(ByVal Val As Object) As String
		Dim ReturnValue As String = Nothing

		If IsNothing(Val) = True Then
			ReturnValue = "STRING"
		Else
			If TypeOf (Val) Is Boolean Then
				ReturnValue = "BOOL"
			ElseIf TypeOf (Val) Is Integer Then
				ReturnValue = "INTEGER"
			ElseIf TypeOf (Val) Is String Then
				ReturnValue = "STRING"
			ElseIf TypeOf (Val) Is DateTime Then
				ReturnValue = "DATE"
			ElseIf TypeOf (Val) Is Double Then
				ReturnValue = "DOUBLE"
			Else
				VisLogger01.Log("GetTypeString(Val As Object) 함수", "구현안됨")
			End If
		End If

		Return ReturnValue

	End Function

	''' <summary>
	''' Reads the current value of the first control named ControlName anywhere under Form, since
	''' Controls.Find searches nested containers. The case is chosen by the exact runtime type name,
	''' so a subclass of a listed control falls into Case Else, which logs it and gives Nothing. A
	''' missing control also gives Nothing.
	''' </summary>
	Public Shared Function GetControlValues(ByVal Form As UserControl,ByVal ControlName As String) As Object

		Dim ReturnValue As Object = Nothing

		Dim ResultFindControl() As Control = Form.Controls.Find(ControlName, True)
		If ResultFindControl.Length = 0 Then
			Return ReturnValue
		Else

			If ResultFindControl.Length > 0 And IsNothing(ResultFindControl(0).GetType) = False Then

				Select Case ResultFindControl(0).GetType.FullName
					Case "System.Windows.Forms.MaskedTextBox", "System.Windows.Forms.TextBox"
						ReturnValue = ResultFindControl(0).Text
					Case "System.Windows.Forms.RichTextBox"
						' Line feeds are replaced by the separator constant so that multi-line
						' text fits in one attribute value; SetValueToControls puts them back.
						ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.RichTextBox).Text.Replace(vbLf, GlobalConst.C_SEPARATE_DOUBLEINTEGRAL)
					Case "FENVELIX.VisUserInterfaceForm.CInputTextBox"
						' In transfer-input mode, or when the box is multi-line, FormattedText is
						' read instead of Text.
						If CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).UseTransferInputMode = True Then
							ReturnValue = CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText
						Else
							If CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).Multiline = True Then
								ReturnValue = CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText
							Else
								ReturnValue = ResultFindControl(0).Text
							End If
						End If
					Case "VisCurrencyTextBox.CurrencyTextBox"
						ReturnValue = ResultFindControl(0).Text
					Case "System.Windows.Forms.DateTimePicker"
						' A picker whose checkbox is shown but unchecked reads as "", which
						' SetValueToControls turns back into an unchecked picker; otherwise the
						' Date itself is returned.
						If CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).ShowCheckBox = True Then
							If CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Checked = True Then
								ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value
							Else
								ReturnValue = ""
							End If
						Else
							ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value
						End If
					Case "System.Windows.Forms.CheckBox"
						ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.CheckBox).Checked
					Case "System.Windows.Forms.RadioButton"
						ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.RadioButton).Checked
					Case "System.Windows.Forms.ComboBox", "FENVELIX.CComboBox"
						' When SelectedValue is Nothing, the displayed Text is returned instead.
						If IsNothing(CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedValue) Then
							ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.ComboBox).Text
						Else
							ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedValue
						End If
					Case Else
						VisLogger01.Log("CXmlLoadProcessor01:LoadXMLData", "'" & ResultFindControl(0).GetType.FullName & "' Control Case is Not Implemented at GetControlValues()")
				End Select

			Else
				VisLogger01.Log("CXmlLoadProcessor01:GetControlValues", " 함수 GetControlValues 에서 논리적 오류 발생")
			End If
			Return ReturnValue
		End If

	End Function

	''' <summary>
	''' Variant of GetControlValues for mostly the same control types, with two differences. The
	''' currency box gives only the integer part of its data: text "1234.50" is split at the dot and
	''' becomes "1234". RichTextBox has no case here, so it is logged and gives Nothing.
	''' </summary>
	Public Shared Function GetControlForMaxLengthCheck(ByVal Form As UserControl,ByVal ControlName As String) As Object

		Dim ReturnValue As Object = Nothing

		Dim ResultFindControl() As Control = Form.Controls.Find(ControlName, True)
		If ResultFindControl.Length = 0 Then
			Return ReturnValue
		Else

			If ResultFindControl.Length > 0 And IsNothing(ResultFindControl(0).GetType) = False Then

				Select Case ResultFindControl(0).GetType.FullName
					Case "System.Windows.Forms.MaskedTextBox", "System.Windows.Forms.TextBox"
						ReturnValue = ResultFindControl(0).Text
					Case "FENVELIX.VisUserInterfaceForm.CInputTextBox"
						If CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).UseTransferInputMode = True Then
							ReturnValue = CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText
						Else
							If CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).Multiline = True Then
								ReturnValue = CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText
							Else
								ReturnValue = ResultFindControl(0).Text
							End If
						End If
					Case "VisCurrencyTextBox.CurrencyTextBox"
						ReturnValue = CType(ResultFindControl(0), VisCurrencyTextBox.CurrencyTextBox).GetCurrencyData
						' 소수점 처리 . 나와서 .으로 처리시키고 앞 문자열만 취한다.
						Dim TempSplit As String() = Split(CStr(ReturnValue), ".")
						ReturnValue = TempSplit(0)
					Case "System.Windows.Forms.DateTimePicker"
						If CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).ShowCheckBox = True Then
							If CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Checked = True Then
								ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value
							Else
								ReturnValue = ""
							End If
						Else
							ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value
						End If
					Case "System.Windows.Forms.CheckBox"
						ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.CheckBox).Checked
					Case "System.Windows.Forms.RadioButton"
						ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.RadioButton).Checked
					Case "System.Windows.Forms.ComboBox", "FENVELIX.CComboBox"
						If IsNothing(CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedValue) Then
							ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.ComboBox).Text
						Else
							ReturnValue = CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedValue
						End If
					Case Else
						VisLogger01.Log("CXmlLoadProcessor01:LoadXMLData", "'" & ResultFindControl(0).GetType.FullName & "' Control Case is Not Implemented at GetControlValues()")

				End Select

			Else
				VisLogger01.Log("CXmlLoadProcessor01:GetControlValues", " 함수 GetControlValues 에서 논리적 오류 발생")
			End If

			Return ReturnValue
		End If

	End Function

	''' <summary>
	''' Resets every control listed in the metacontrol entries and applies its REQUIRED and
	''' MAX_LENGTH settings through SetControlDefaultValues. REQUIRED counts as true only for "Y" in
	''' either case. A MAX_LENGTH that is blank, "-1" or not an integer becomes -1, which leaves
	''' text box limits unchanged; "20" sets 20, and the "0" default from LoadXmlVersionedForm is
	''' passed on as 0. A failure on one entry is logged and the loop goes on; the returned flag
	''' reflects only the last entry.
	''' </summary>
	Public Shared Function SetFormControlDefaultValues(ByVal Form As UserControl, ByVal MetaValues As List(Of PairCollection(Of String, String))) As Boolean
		Dim fStatus As Boolean = False
		Dim MetaCotrols As String = ""
		Dim MetaRequired As String = ""
		Dim MetaMaxLength As String = ""

		For Each listItem As PairCollection(Of String, String) In MetaValues
			Try
				If listItem.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.CONTROL)).Count > 0 Then
					MetaCotrols = listItem.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.CONTROL))(0).Value
				End If
				If listItem.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED)).Count > 0 Then
					MetaRequired = listItem.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED))(0).Value
				End If
				If listItem.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH)).Count > 0 Then
					MetaMaxLength = listItem.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH))(0).Value
				End If

				Dim tmpIsReq As Boolean = False
				If MetaRequired.ToUpper = "Y" Then
					tmpIsReq = True
				Else
					tmpIsReq = False
				End If

				Dim tmpMaxLength As Integer = -1
				If Trim(MetaMaxLength).Length = 0 Or Trim(MetaMaxLength) = "-1" Or Integer.TryParse(MetaMaxLength, tmpMaxLength) = False Then

					tmpMaxLength = -1
				Else
					Integer.TryParse(MetaMaxLength, tmpMaxLength)
				End If

				fStatus = CXmlLoadProcessor01.SetControlDefaultValues(Form, MetaCotrols, tmpIsReq, tmpMaxLength)
				If fStatus = False Then
				End If

			Catch e As Exception
				VisLogger01.Log("CXmlLoadProcessor01:SetFormControlDefaultValues", e.Message)
			End Try

		Next
		Return fStatus
	End Function

	''' <summary>
	''' Resets one control, found by name, to its empty or default state, and applies the length
	''' limit, required flag and optional initial value where the control's type supports them.
	''' Returns False when no control has that name or the reset throws (logged with the control
	''' name). Any control that is found returns True, including unsupported types that are only
	''' logged.
	''' </summary>
	Public Shared Function SetControlDefaultValues(ByVal Form As UserControl,ByVal ControlName As String, Optional ByVal IsReq As Boolean = False, Optional ByVal Max_Length As Integer = -1, Optional ByVal InitailValue As String = "") As Boolean
		Dim fStatus As Boolean = False

		Dim ResultFindControl() As Control = Form.Controls.Find(ControlName, True)
		Try
			If ResultFindControl.Length = 0 Then

			ElseIf ResultFindControl.Length > 0 And IsNothing(ResultFindControl(0).GetType) = False Then

				Select Case ResultFindControl(0).GetType.FullName
					Case "VisCurrencyTextBox.CurrencyTextBox"
						ResultFindControl(0).Text = ""
						' The currency box takes Max_Length as its amount length even when it is
						' -1.
						CType(ResultFindControl(0), VisCurrencyTextBox.CurrencyTextBox).AmountLength = Max_Length
						If Trim(InitailValue).Length > 0 Then ResultFindControl(0).Text = InitailValue
						fStatus = True

					Case "System.Windows.Forms.MaskedTextBox"
						ResultFindControl(0).Text = ""

						' -1 leaves MaxLength as it is; any other value, including 0, is applied.
						If Max_Length > -1 Then
							CType(ResultFindControl(0), System.Windows.Forms.MaskedTextBox).MaxLength = Max_Length
						Else

						End If

						If Trim(InitailValue).Length > 0 Then ResultFindControl(0).Text = InitailValue
						fStatus = True

					Case "System.Windows.Forms.TextBox"
						ResultFindControl(0).Text = ""

						If Max_Length > -1 Then
							CType(ResultFindControl(0), System.Windows.Forms.TextBox).MaxLength = Max_Length
						Else

						End If

						If Trim(InitailValue).Length > 0 Then ResultFindControl(0).Text = InitailValue
						fStatus = True

					Case "System.Windows.Forms.RichTextBox"
						ResultFindControl(0).Text = ""

						If Max_Length > -1 Then
							CType(ResultFindControl(0), System.Windows.Forms.RichTextBox).MaxLength = Max_Length
						Else

						End If
						If Trim(InitailValue).Length > 0 Then ResultFindControl(0).Text = InitailValue
						fStatus = True

					Case "FENVELIX.VisUserInterfaceForm.CInputTextBox"
						' The custom box is reset to its own TextDefault; a non-blank default is
						' shown in dark gray, and an empty box gets blue text. Its MaxLength is
						' set for any value other than -1, and IsRequired comes from the REQUIRED
						' setting.
						ResultFindControl(0).Text = CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).TextDefault
						If ResultFindControl(0).Text.Trim.Equals("") = False Then
							CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).ForeColor = Color.DarkGray
						Else
							CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).ForeColor = Color.Blue
						End If

						If Not Max_Length = -1 Then
							CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).MaxLength = Max_Length
						Else


						End If

						CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).IsRequired = IsReq

						If Trim(InitailValue).Length > 0 Then ResultFindControl(0).Text = InitailValue
						fStatus = True
					Case "System.Windows.Forms.DateTimePicker"
						' This case only unchecks the picker. Its Value changes only when
						' InitailValue is given, and Date.Parse throws on text it cannot parse,
						' which ends in the catch and returns False.
						CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Checked = False

						If Trim(InitailValue).Length > 0 Then
							CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value = Date.Parse(InitailValue)
							fStatus = True
						End If
					Case "System.Windows.Forms.CheckBox"
						CType(ResultFindControl(0), System.Windows.Forms.CheckBox).Checked = False
						fStatus = True
					Case "System.Windows.Forms.RadioButton"
						CType(ResultFindControl(0), System.Windows.Forms.RadioButton).Checked = False
						fStatus = True
					Case "System.Windows.Forms.ComboBox", "FENVELIX.CComboBox"
						' SelectedIndex 0 selects the first item; for a combo with no items this
						' throws, so the reset is logged and returns False. MaxLength also
						' receives Max_Length, including -1.
						CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedIndex = 0
						CType(ResultFindControl(0), System.Windows.Forms.ComboBox).MaxLength = Max_Length
						fStatus = True

					Case Else
						VisLogger01.Log("SetControlDefaultValues 함수", "'" & ResultFindControl(0).GetType.FullName & "' Control Case is Not Implemented at SetControlDefaultValues")

				End Select
				fStatus = True
			Else
				VisLogger01.Log("CXmlLoadProcessor01:SetControlDefaultValues", " 함수 SetValueToControls 에서 논리적 오류 발생")
			End If
		Catch e As Exception
			VisLogger01.Log("CXmlLoadProcessor01:SetControlDefaultValues", e.Message & " ControlName : " & ControlName)
			VisLogger01.WriteException(e)
		End Try
		Return fStatus
	End Function

	''' <summary>
	''' Writes a data file: ROOT contains FORM with NAME, FORM contains VERSION with NUMBER, and
	''' VERSION holds one META_VALUE element per entry with its NAME, VALUE, TYPE and CTRL_TYPE.
	''' Callback entries are appended to MetaValues first, so the caller's list keeps them. A
	''' missing folder is created, an existing file is overwritten, and the text is EUC-KR encoded.
	''' Each entry must hold all four keys; otherwise the lookup throws and, like any error, is
	''' rethrown to the caller.
	''' </summary>
	Public Shared Function SaveXMLDataFile(ByVal FilePath As String, ByVal FormName As String, ByVal Version As String, ByRef MetaValues As List(Of PairCollection(Of String, String)), Optional ByVal CallBackListPrint As List(Of IUIFormStandard.MyDataAddFileSaveCallBack) = Nothing) As Boolean
		Dim ReturnValue As Boolean = False

		Dim xtw As XmlTextWriter
		Dim xmlSetting As XmlWriterSettings
		Dim xtr As XmlWriter

		Dim FileSaveDoc As XmlDocument
		Dim xmldecl As XmlDeclaration
		Dim nRoot As XmlElement
		Dim atRoot_Name As XmlAttribute
		Dim nForm As XmlElement
		Dim nVersion As XmlElement
		Dim atVersion_Version As XmlAttribute

		Try
			If IsNothing(CallBackListPrint) = False Then
				CXmlLoadProcessor01.DoAddSaveForPrint(CallBackListPrint, MetaValues)
			End If

			If IO.Directory.Exists(IO.Path.GetDirectoryName(FilePath)) Then

			Else
				IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
			End If

			xtw = New XmlTextWriter(New StreamWriter(FilePath, False, Encoding.GetEncoding("EUC-KR")))

			xmlSetting = New XmlWriterSettings()
			xmlSetting.ConformanceLevel = ConformanceLevel.Auto
			xmlSetting.Indent = True
			xmlSetting.IndentChars = vbTab
			xmlSetting.NewLineChars = vbNewLine
			xmlSetting.NewLineOnAttributes = False
			xmlSetting.Encoding = Encoding.GetEncoding("EUC-KR")

			xtr = XmlWriter.Create(xtw, xmlSetting)

			FileSaveDoc = New XmlDocument
			xmldecl = FileSaveDoc.CreateXmlDeclaration("1.0", "euc-kr", Nothing)
			nRoot = FileSaveDoc.CreateElement("ROOT")
			' The NAME attribute is attached to FORM, not ROOT, because the loaders read it from
			' the first child of ROOT.
			atRoot_Name = FileSaveDoc.CreateAttribute("NAME")
			atRoot_Name.Value = FormName
			nForm = FileSaveDoc.CreateElement("FORM")
			nForm.Attributes.Append(atRoot_Name)

			atVersion_Version = FileSaveDoc.CreateAttribute("NUMBER")
			atVersion_Version.Value = Version
			nVersion = FileSaveDoc.CreateElement("VERSION")
			nVersion.Attributes.Append(atVersion_Version)

			For Each nSubItem As PairCollection(Of String, String) In MetaValues
				Dim nItem As XmlElement = FileSaveDoc.CreateElement("META_VALUE")

				Dim atName As XmlAttribute = FileSaveDoc.CreateAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME))
				atName.Value = nSubItem.FindByKey(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME))(0).Value
				nItem.Attributes.Append(atName)

				Dim atValue As XmlAttribute = FileSaveDoc.CreateAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE))
				atValue.Value = nSubItem.FindByKey(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE))(0).Value
				nItem.Attributes.Append(atValue)

				Dim atType As XmlAttribute = FileSaveDoc.CreateAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE))
				atType.Value = nSubItem.FindByKey(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE))(0).Value
				nItem.Attributes.Append(atType)

				atType = FileSaveDoc.CreateAttribute(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE))
				atType.Value = nSubItem.FindByKey(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE))(0).Value
				nItem.Attributes.Append(atType)

				nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
				nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
				nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
				nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))

				nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))

				nVersion.AppendChild(nItem)

			Next

			nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
			nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nVersion.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nForm.AppendChild(nVersion)
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nForm.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			' The declaration is appended before any other node, because an XmlDocument accepts it
			' only as its first node.
			FileSaveDoc.AppendChild(xmldecl)
			nRoot.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
			nRoot.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nRoot.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			nRoot.AppendChild(nForm)
			nRoot.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
			nRoot.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))
			FileSaveDoc.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbNewLine))
			FileSaveDoc.AppendChild(FileSaveDoc.CreateSignificantWhitespace(vbTab))

			FileSaveDoc.AppendChild(nRoot)

			' Flush and Close push the buffered text to the file, and True is set only after both
			' succeed.
			FileSaveDoc.WriteTo(xtr)
			xtr.Flush()
			xtr.Close()
			ReturnValue = True
		Catch e As Exception
			ReturnValue = False
			Throw e
		End Try

		Return ReturnValue
	End Function

	''' <summary>
	''' Saves XMLSaveData for the current form and version through a save dialog. Without a
	''' remembered path, the dialog is prefilled with Menutext (line breaks removed) or, if that is
	''' blank, the form name. For an existing file it opens at that file's folder and name;
	''' otherwise it uses the path as the folder and Menutext as the name. Cancel, or any error
	''' (which is swallowed), gives False.
	''' </summary>
	Public Function SaveXmlData(Optional ByVal CallBackListPrint As List(Of  IUIFormStandard.MyDataAddFileSaveCallBack) = Nothing, Optional ByVal Menutext As String = "") As Boolean
		Dim bFlag As Boolean = False

		Dim SaveDialog As New SaveFileDialog
		Try
			If IsNothing(CallBackListPrint) = False Then
				' Callback entries go into XMLSaveData.MetaValues here, and the save call below
				' passes no callbacks of its own, so they remain in XMLSaveData.MetaValues after
				' this call.
				CXmlLoadProcessor01.DoAddSaveForPrint(CallBackListPrint, XMLSaveData.MetaValues)
			End If

			Dim _fCheckNewPath As Boolean = False

			If IsNothing(DataFilePath) Then
				_fCheckNewPath = True
			ElseIf String.IsNullOrEmpty(DataFilePath) Then
				_fCheckNewPath = True
			End If

			If _fCheckNewPath = True Then
				SaveDialog.InitialDirectory = DataFilePath
				If Menutext.Trim.Length > 0 Then
					SaveDialog.FileName = Menutext.Replace(vbCrLf, "")
				Else
					SaveDialog.FileName = Me._FormName
				End If

			Else
				If IO.File.Exists(DataFilePath) Then
					SaveDialog.InitialDirectory = New IO.FileInfo(DataFilePath).DirectoryName
					SaveDialog.FileName = (New IO.FileInfo(DataFilePath)).Name

				Else
					SaveDialog.InitialDirectory = DataFilePath
					SaveDialog.FileName = Menutext.Replace(vbCrLf, "")
				End If

			End If

			SaveDialog.Filter = GlobalConst.C_STRING_FILTER_WRITEONLY
			If SaveDialog.ShowDialog() = DialogResult.OK Then
				' DataFilePath takes the chosen name before writing, so even a failed write leaves
				' it pointing at that file.
				DataFilePath = SaveDialog.FileName
				If CXmlLoadProcessor01.SaveXMLDataFile(DataFilePath, Me._FormName, Me._Version, XMLSaveData.MetaValues) = True Then
					Me._DataFilePath = DataFilePath
					bFlag = True
				End If

			Else

			End If

		Catch e As Exception
		End Try

		Return bFlag
	End Function

	Public Shared Function CAnyType(Of T)(ByRef UTO As Object) As T
		Return CType(UTO, T)
	End Function

	''' <summary>
	''' Parses a stored VALUE by its TYPE tag, which is trimmed and matched in any case. STRING
	''' returns the text unchanged; DATE, BOOL, INTEGER and DOUBLE return typed values; an unknown
	''' tag is logged. Every failure, including a thrown ArgumentException, ends in Nothing, so
	''' callers treat Nothing as "could not convert".
	''' </summary>
	Public Shared Function GetValueMetaValue(ByVal TypeName As String, ByVal Val As String) As Object
		Dim ReturnValue As Object = Nothing

		Try
			Dim TempUpperTypeName As String = Trim(TypeName.ToUpper())
			Select Case TempUpperTypeName
				Case "STRING"
					ReturnValue = Val
				Case Else
					Select Case TempUpperTypeName
						Case "DATE"
							' val  2013-01-10
							Dim nY As Integer
							Dim nM As Integer
							Dim nD As Integer

							' Example: "2013/01/10" and "2013-01-10" both become "20130110", which
							' splits into year 2013, month 1 and day 10. The month must be 1-12
							' and the day 1-31. A day past the month's end, such as "20130230",
							' passes these checks, but New Date throws and the result is Nothing.
							' Any length other than 8 also gives Nothing.
							Val = Val.Replace(Space(1), "")
							Val = Val.Replace("-", "")
							Val = Val.Replace("/", "")
							If Val.Length = 8 Then
								If Integer.TryParse(Val.Substring(0, 4), nY) = True Then
									' Convert Year
									If Integer.TryParse(Val.Substring(4, 2), nM) = True And nM > 0 And nM < 13 Then
										' Convert Month
										If Integer.TryParse(Val.Substring(6, 2), nD) = True And nD > 0 And nD < 32 Then
											' Convert Day
											Return New Date(nY, nM, nD)
										Else
											VisLogger01.Log("CXmlLoadProcessor01:GetValueMetaValue", " 함수 GetValueMetaValue 에서 오류 (0) 발생")
										End If
									Else
										VisLogger01.Log("CXmlLoadProcessor01:GetValueMetaValue", " 함수 GetValueMetaValue 에서 오류 (1) 발생")
									End If
								Else
									VisLogger01.Log("CXmlLoadProcessor01:GetValueMetaValue", " 함수 GetValueMetaValue 에서 오류 (2) 발생")
								End If
							Else
								Throw New ArgumentException
							End If
						Case "BOOL"
							Dim bTrue As Boolean
							' Only "TRUE" or "FALSE", in any case, are accepted; "1" or "Y" give
							' Nothing.
							Select Case Val.ToUpper
								Case "TRUE"
									bTrue = True
								Case "FALSE"
									bTrue = False
								Case Else
									Throw New ArgumentException()
							End Select
							Return bTrue
						Case "INTEGER"
							Dim iret As Integer
							' Integer and Double use TryParse with the current culture; text that
							' does not parse gives Nothing.
							If Integer.TryParse(Val, iret) = True Then
								Return iret
							Else
								Throw New ArgumentException()
							End If
						Case "DOUBLE"
							Dim iret As Double
							If Double.TryParse(Val, iret) = True Then
								Return iret
							Else
								Throw New ArgumentException()
							End If
						Case Else
							VisLogger01.Log("GetValueMetaValue 함수", "Not Added Type Convert  Logic! TYPE NAME : " & TypeName)
							Return Nothing
					End Select
			End Select
		Catch e As Exception
		End Try

		Return ReturnValue
	End Function

	''' <summary>
	''' Last list of control values built by a LoadXMLData overload; each entry holds CONTROL, VALUE
	''' and TYPE.
	''' </summary>
	Private ListLoadDataToCtrl As List(Of PairCollection(Of String, Object)) = Nothing

	''' <summary>
	''' Pairs each metacontrol entry with the saved value of the same NAME and returns the converted
	''' values to write into controls. A value is kept only when all of these hold: it converts by
	''' its TYPE, the entry names a CONTROL, the saved entry has a CTRL_TYPE key, UserControl is
	''' given, a control with that name exists, and the saved CTRL_TYPE is either empty or equal to
	''' the control's runtime type name. For example, a value saved from a TextBox is dropped if the
	''' named control is now a CheckBox. Without UserControl, the list is empty.
	''' </summary>
	Public Function MakeListLoadDataToCtrl(ByVal MetaControls As List(Of PairCollection(Of String, String)),ByVal MetaValues As List(Of PairCollection(Of String, String)),Optional ByVal UserControl As UserControl = Nothing) As List(Of PairCollection(Of String, Object))
		Dim ReturnList As New List(Of  PairCollection(Of String, Object))

		Dim TempValue As Object = Nothing
		Dim TempValuePairCollection As PairCollection(Of String, String) = Nothing

		Try

			For Each MetaItem As PairCollection(Of String, String) In MetaControls
				If MetaItem.FindByKey("NAME").Count > 0 And IsNothing(MetaItem.FindByKey("NAME")(0).Value) = False Then
					TempValuePairCollection = GetValueTypeFromXmlMetaValue(MetaItem.FindByKey("NAME")(0).Value, MetaValues)
					If Not IsNothing(TempValuePairCollection) Then
						If TempValuePairCollection.Count > 0 Then
							' 형 변환 할 수 있을시 형변환
							TempValue = GetValueMetaValue(TempValuePairCollection.FindByKey("TYPE")(0).Value, TempValuePairCollection.FindByKey("VALUE")(0).Value)
							' STRING values never convert to Nothing, so an empty saved text is
							' still applied; values of other types that fail to parse are skipped.
							If Not IsNothing(TempValue) Then
								If MetaItem.FindByKey("CONTROL").Count > 0 Then
									If TempValuePairCollection.FindByKey("CTRL_TYPE").Count > 0 Then
										If IsNothing(UserControl) = False Then
											If UserControl.Controls.Find(MetaItem.FindByKey("CONTROL")(0).Value, True).Length > 0 Then
												' 비교 제어
												If UserControl.Controls.Find(MetaItem.FindByKey("CONTROL")(0).Value, True)(0).GetType.FullName = TempValuePairCollection.FindByKey("CTRL_TYPE")(0).Value Then
													ReturnList.Add(CXml_META_VALUE.MakeCtrlValue(MetaItem.FindByKey("CONTROL")(0).Value, TempValue, TempValuePairCollection.FindByKey("TYPE")(0).Value, ""))
												Else
													If TempValuePairCollection.FindByKey("CTRL_TYPE")(0).Value = "" Then
														ReturnList.Add(CXml_META_VALUE.MakeCtrlValue(MetaItem.FindByKey("CONTROL")(0).Value, TempValue, TempValuePairCollection.FindByKey("TYPE")(0).Value, ""))
													End If
												End If
											End If
										Else
										End If
									End If
								End If
							Else
								' Value Type parse Failed.
							End If
						Else

						End If
					Else
						VisLogger01.Log("CXmlLoadProcessor01:SetValueToControls", " 함수 MakeListLoadDataToCtrl 에서 논리적 오류 (0) 발생")
					End If
				Else
					VisLogger01.Log("CXmlLoadProcessor01:SetValueToControls", " 함수 MakeListLoadDataToCtrl 에서 논리적 오류 (0) 발생")
				End If
			Next

		Catch e As Exception
			VisLogger01.WriteException(e)
		End Try

		Return ReturnList
	End Function

	''' <summary>
	''' Returns the first saved value entry whose NAME equals MetaName, or Nothing. Only the
	''' not-found case, or an exception during the scan, is logged with MetaName.
	''' </summary>
	Public Shared Function GetValueTypeFromXmlMetaValue (ByVal MetaName As String,ByVal MetaValues As List(Of  PairCollection(Of String, String))) As PairCollection(Of String, String)

		Dim ReturnPair As PairCollection(Of String, String) = Nothing

		Try
			For Each item As PairCollection(Of String, String) In MetaValues
				If item.FindByKey("NAME").Count > 0 _
				And item.FindByKey("NAME")(0).Value = MetaName Then

				ReturnPair = item
				Return ReturnPair
			  End If
			Next
		Catch et As Exception
		End Try

		VisLogger01.Log("CXmlLoadProcessor01:GetValueTypeFromXmlMetaValue", " 함수 GetValueTypeFromXmlMetaValue 에서 논리적 오류 발생" & " : " & MetaName)
		Return ReturnPair

	End Function

	''' <summary>
	''' Writes Value into the first control named ControlName under Form and chooses the conversion
	''' by the control's exact runtime type. Returns ControlName when the value was handled,
	''' including an unsupported type that is only logged. Returns Nothing when the control is
	''' missing, Value is Nothing, a date lies outside the picker's range, or the write throws
	''' (logged).
	''' </summary>
	Public Shared Function SetValueToControls(ByVal Form As UserControl, ByVal ControlName As String, ByVal Value As Object, ByVal ValType As String) As String
		Dim ReturnControlName As String = Nothing

		Dim ResultFindControl() As Control = Form.Controls.Find(ControlName, True)
		Try
			If ResultFindControl.Length = 0 Then
				Return Nothing
			End If

			If IsNothing(Value) = False And ResultFindControl.Length > 0 And IsNothing(ResultFindControl(0).GetType) = False Then

				Select Case ResultFindControl(0).GetType.FullName

					Case "System.Windows.Forms.MaskedTextBox", "System.Windows.Forms.TextBox", "VisCurrencyTextBox.CurrencyTextBox"
						If TypeOf (Value) Is String Then
							ResultFindControl(0).Text = CStr(Value)
						Else
							ResultFindControl(0).Text = CStr(Value)
						End If

					Case "System.Windows.Forms.RichTextBox"
						If TypeOf (Value) Is String Then
							ResultFindControl(0).Text = CStr(Value).Replace(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL, vbLf)
						Else
							ResultFindControl(0).Text = CStr(Value).Replace(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL, vbLf)
						End If

					Case "FENVELIX.VisUserInterfaceForm.CInputTextBox"
						If CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).UseTransferInputMode = True Then
							' In transfer-input mode, a value with any line longer than
							' MaxInputCharsInLine is re-wrapped by CreateMultiLine, using the
							' separator constant, MaxInputLine and MaxInputCharsInLine; a value
							' that already fits is set unchanged.
							If Not IsValidDataStringFormat(CStr(Value),CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).MaxInputCharsInLine) Then
								CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText = CreateMultiLineMoudle.CreateMultiLine(CStr(Value), GlobalConst.C_SEPARATE_DOUBLEINTEGRAL, CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).MaxInputLine, CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).MaxInputCharsInLine)

							Else
								CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText = CStr(Value)
							End If
						Else
							If CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).Multiline = True Then
								CType(ResultFindControl(0), VisUserInterfaceForm.CInputTextBox).FormattedText = CStr(Value)
							Else
								ResultFindControl(0).Text = CStr(Value)
							End If
						End If

					Case "System.Windows.Forms.DateTimePicker"
						' "" is how GetControlValues saves an unchecked picker, so it is restored
						' as shown but unchecked. A non-Date value goes through GetValueMetaValue
						' with ValType before the range check.
						If CStr(Value) = "" Then
							CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).ShowCheckBox = True
							CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Checked = False
						Else

							If TypeOf (Value) Is Date Then
								CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value = CDate(Value)
								CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Checked = True
							Else
								Dim DateControlValue As Date = CDate(GetValueMetaValue(ValType, CStr(Value)))
								If CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).MinDate <= DateControlValue And CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).MaxDate >= DateControlValue Then
									CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Value = CDate(GetValueMetaValue(ValType, CStr(Value)))
									CType(ResultFindControl(0), System.Windows.Forms.DateTimePicker).Checked = True
								Else

									Return Nothing
								End If

							End If
						End If

					Case "System.Windows.Forms.CheckBox"
						If TypeOf (Value) Is Boolean Then
							CType(ResultFindControl(0), System.Windows.Forms.CheckBox).Checked = CBool(Value)
						Else

							CType(ResultFindControl(0), System.Windows.Forms.CheckBox).Checked = CBool(GetValueMetaValue(ValType, CStr(Value)))
						End If
					Case "System.Windows.Forms.RadioButton"
						If TypeOf (Value) Is Boolean Then
							CType(ResultFindControl(0), System.Windows.Forms.RadioButton).Checked = CBool(Value)
						Else

							CType(ResultFindControl(0), System.Windows.Forms.RadioButton).Checked = CBool(GetValueMetaValue(ValType, CStr(Value)))
						End If
					Case "System.Windows.Forms.ComboBox", "FENVELIX.CComboBox"
						Dim iret As Integer = 0
						' In DropDown style, the items are searched for a CComboItem whose VALUE
						' text equals the value. A match selects that item and returns at once;
						' otherwise the value is put into the editable text. Other styles only set
						' SelectedValue.
						If CType(ResultFindControl(0), System.Windows.Forms.ComboBox).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown Then
							For Each obj As Object In CType(ResultFindControl(0), System.Windows.Forms.ComboBox).Items
								If TypeOf (obj) Is VisUserInterfaceForm.CComboItem Then
									If CType(obj, VisUserInterfaceForm.CComboItem).VALUE.ToString = CStr(Value) Then
										CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedValue = CStr(Value)
										Return ControlName
									End If
								End If
								iret = iret + 1
							Next
							If IsNothing(Value) = False Then
								If String.IsNullOrEmpty(CStr(Value)) = False Then
									CType(ResultFindControl(0), System.Windows.Forms.ComboBox).Text = CStr(Value)
								Else
									CType(ResultFindControl(0), System.Windows.Forms.ComboBox).Text = ""
								End If

							End If
						Else
							CType(ResultFindControl(0), System.Windows.Forms.ComboBox).SelectedValue = CStr(Value)
						End If
					Case Else
						VisLogger01.Log("CXmlLoadProcessor01:SetValueToControls", "'" & ResultFindControl(0).GetType.FullName & "' Control Case is Not Implemented")
						ReturnControlName = ControlName
				End Select

				ReturnControlName = ControlName
			End If
		Catch e As Exception
			VisLogger01.Log("CXmlLoadProcessor01:SetValueToControls", e.Message)
			VisLogger01.WriteException(e)
			Return Nothing
		End Try

		Return ReturnControlName
	End Function

	''' <summary>
	''' Gives each callback a fresh list to fill and appends its non-empty result to MetaValues in
	''' callback order, changing the caller's list in place. Always returns True; an exception from
	''' a callback propagates to the caller.
	''' </summary>
	Public Shared Function DoAddSaveForPrint(ByRef CallBackList As  List(Of IUIFormStandard.MyDataAddFileSaveCallBack),ByRef MetaValues As List(Of PairCollection(Of String, String))) As Boolean
		Dim ReturnValue As Boolean = False

		Dim tmpMetaValues As List(Of PairCollection(Of String, String))

		For Each CallBackSub As IUIFormStandard.MyDataAddFileSaveCallBack In CallBackList
			tmpMetaValues = New List(Of PairCollection(Of String, String))
			CallBackSub.Invoke(tmpMetaValues)
			If tmpMetaValues.Count > 0 Then
				MetaValues.AddRange(tmpMetaValues)
			End If
			tmpMetaValues = Nothing

		Next
		ReturnValue = True
		Return ReturnValue
	End Function

	''' <summary>
	''' Returns the NAME attribute of the first child of ROOT, which is the FORM element in files
	''' from SaveXMLDataFile, without reading anything else. A missing file gives Nothing, a missing
	''' attribute gives "", and a parse or other error is logged and gives Nothing.
	''' </summary>
	Public Function LoadXMLDataFormName(ByVal FilePath As String) As String
		Dim ReturnValue As String = Nothing

		Try
			If File.Exists(FilePath) Then

				Dim xpn As XPath.XPathNavigator
				Dim xmlpn As XPath.XPathDocument = CreateSafeXPathDocument(FilePath)
				xpn = xmlpn.CreateNavigator()
				Dim [nameSpace] As New XmlNamespaceManager(xpn.NameTable)
				Dim itr As XPath.XPathNodeIterator

				itr = xpn.Select("//ROOT/*", [nameSpace])
				itr.MoveNext()

				ReturnValue = itr.Current.GetAttribute("NAME", "")

			End If
		Catch XmlEx As XmlException
			ReturnValue = Nothing
			VisLogger01.Log("CXmlLoadProcessor01:LoadXMLDataFormName", "옳바르지 않은 XML 파일을 읽을려고 함.")
			VisLogger01.WriteException(XmlEx)
			Return ReturnValue

		Catch e As Exception
			ReturnValue = Nothing
			VisLogger01.WriteException(e)
			Return ReturnValue
		Finally
			' Clears the shared navigator fields that LoadXmlSection and LoadXmlVersionedForm
			' fill, although this method reads through its own local document.
			XpathDoc = Nothing
			XpathNavi = Nothing
		End Try

		Return ReturnValue
	End Function

	''' <summary>
	''' Checks that every line of input_string, split on the first character of the separator
	''' constant, has at most MaxInputCharsInLine characters. With a limit of 5, "abc" plus the
	''' separator plus "defgh" passes, while "abc" plus the separator plus "defghi" fails. A string
	''' that begins with the separator is not split; it is measured as a whole.
	''' </summary>
	Public Shared Function IsValidDataStringFormat(ByVal input_string As String,ByVal MaxInputCharsInLine As Integer) As Boolean
		Dim ReturnBolean As Boolean = False

		If input_string.IndexOf(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL) > 0 Then
			Dim words As String() = input_string.Split(CChar(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL))
			For Each word As String In words
				If word.Length > MaxInputCharsInLine Then
					Return False
				End If
			Next
			ReturnBolean = True
		Else
			If input_string.Length > MaxInputCharsInLine Then
			Else
				ReturnBolean = True
			End If

		End If


		Return ReturnBolean
	End Function
End Class
End Namespace
