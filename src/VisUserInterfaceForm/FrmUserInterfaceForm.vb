Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports FENVELIX.VisUserInterfaceForm
Imports System.Xml
Imports System.IO

Namespace VisUserInterfaceForm
Public Interface IbottomToolbar
    Sub OnSave()
    Sub OnPrint()
End Interface

''' <summary>
''' 상단 툴바(저장,인쇄,등등..)
''' </summary>
Public Interface ITopToolBar
    Function OnSave() As Boolean
    Function OnErrorCheck() As Boolean
    Function OnOpen() As Boolean
    Function OnPreview() As Boolean
    Function OnPrint() As Boolean
    Function OnClose() As Boolean
    Function OnClear() As Boolean
End Interface

''' <summary>
''' UCBottom moves focus from its error list only when the second child of PanelContents implements
''' this interface.
''' </summary>
Public Interface IUIFormStandard

      ''' <summary>
      ''' 사용자 정의 화면 입력창 및 변수 초기화
      ''' </summary>
      Function InitalizeFormControls() As Boolean
      ''' <summary>
      ''' 실제 Data Save
      ''' </summary>
      Function MakeXMLSaveData() As CXml_META_VALUE
      ''' <summary>
      ''' 실제 Data Load
      ''' </summary>
      Function LoadXMLData(ByVal FilePath As String) As CXml_META_VALUE
      ''' <summary>
      ''' 입력 초기화 확인여부, 기본 폼로딩 확인
      ''' </summary>
      Function OnInitCheck() As System.Collections.Hashtable
      ''' <summary>
      ''' Calling it without a path passes Nothing as DataFileFullPath.
      ''' </summary>
      Function ClearDataFileName(Optional ByVal DataFileFullPath As String = Nothing) As Boolean

      ''' <summary>
      ''' Both delegates take the list ByRef, so a handler may replace the caller's list as well as
      ''' fill it.
      ''' </summary>
      Delegate Function MyCrossCheckCallBack(ByRef returnvalue As List(Of PairCollection(Of String, String))) As Boolean
      Delegate Function MyDataAddFileSaveCallBack(ByRef returnvalue As List(Of PairCollection(Of String, String))) As Boolean
End Interface

''' <summary>
'''  사용자 정의 공통화면에서 Data Xml File 속성값들 정의
''' </summary>
Public Enum XmlMetaCotrolFileAttrName
    NAME
    CONTROL
    BARCODE
    KORNAME
    REQUIRED
    MAX_LENGTH
    ''' <summary>
    ''' Fixed at 100, so members added above it never shift its value; NAME through MAX_LENGTH take
    ''' 0 to 5.
    ''' </summary>
    INITAIL_VALUE = 100
End Enum
''' <summary>
''' 사용자 정의 공통화면에서 Data Save Xml File 속성값들 정의
''' </summary>
Public Enum XmlSaveFileAttrName
    NAME
    VALUE
    TYPE
    CTRL_TYPE
End Enum
End Namespace
