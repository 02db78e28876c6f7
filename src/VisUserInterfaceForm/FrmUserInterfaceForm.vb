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

''' <summary>
''' The main window: toolbar on top, PanelContents with the UCTop header as Controls(0) and the
''' screen as Controls(1), and the UCBottom error list below.
''' </summary>
Public Class frmUserInterfaceForm

    Private _BodyUserControl As UserControl
    Private _IsClosing As Boolean = False

    Public Sub New(ByVal body As UserControl)
        InitializeComponent()
        _BodyUserControl = body
        PanelContents.Controls.Add(body)
        Text = body.Text
    End Sub

    Public ReadOnly Property BodyUserControl() As UserControl
        Get
            Return _BodyUserControl
        End Get
    End Property

    ''' <summary>
    ''' True once the window starts closing, so the fields skip their Leave checks.
    ''' </summary>
    Public ReadOnly Property IsClosing() As Boolean
        Get
            Return _IsClosing
        End Get
    End Property

    Private Sub frmUserInterfaceForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If TypeOf _BodyUserControl Is IUIFormStandard Then
            CType(_BodyUserControl, IUIFormStandard).InitalizeFormControls()
        End If
        frmUserInterfaceForm_Resize(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Mono disables the owner window while a dialog is open; the fields would take that for their
    ''' own disabling, which empties them, so only enabling is passed on.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        If Enabled Then MyBase.OnEnabledChanged(e)
    End Sub

    Private Sub frmUserInterfaceForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        _IsClosing = True
    End Sub

    ''' <summary>
    ''' Places the header across the top of PanelContents and the screen below it.
    ''' </summary>
    Public Sub frmUserInterfaceForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If _BodyUserControl Is Nothing Then Exit Sub
        UCTop1.SetBounds(0, PanelContents.AutoScrollPosition.Y, Math.Max(PanelContents.ClientSize.Width, _BodyUserControl.Width), UCTop1.Height)
        _BodyUserControl.Location = New Point(0, UCTop1.Bottom)
    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        If Not TypeOf _BodyUserControl Is ITopToolBar Then Exit Sub
        Dim body As ITopToolBar = CType(_BodyUserControl, ITopToolBar)
        If e.ClickedItem Is btnSave Then
            body.OnSave()
        ElseIf e.ClickedItem Is btnErrorCheck Then
            body.OnErrorCheck()
        ElseIf e.ClickedItem Is btnOpen Then
            body.OnOpen()
        ElseIf e.ClickedItem Is btnPreview Then
            body.OnPreview()
        ElseIf e.ClickedItem Is btnPrint Then
            body.OnPrint()
        ElseIf e.ClickedItem Is btnClose Then
            body.OnClose()
        ElseIf e.ClickedItem Is btnClear Then
            body.OnClear()
        End If
    End Sub
End Class
End Namespace
