' Defines a list of key/value pairs that allows duplicate keys, plus plain data classes that hold
' form metadata as sets of attribute pairs grouped under a form name and version. MakeMetaValue
' and MakeCtrlValue each build one four-pair set, and FindMetaData scans a list of such sets for
' the one whose NAME pair matches. VisLogger01 offers shared logging calls that return True.
Namespace VisUserInterfaceForm

''' <summary>
''' Ordered list rather than a dictionary, so the same key may appear many times and lookups return
''' every match in insertion order.
''' </summary>
Public Class PairCollection(Of TKey, TValue)
    Inherits List(Of KeyValuePair(Of TKey, TValue))

    ''' <summary>
    ''' The argument is a position in the list, not a key, so pair(0) returns the first pair added.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As Integer) As KeyValuePair(Of TKey, TValue)
        Get
            Return MyBase.Item(key)
        End Get
    End Property

    'bypass the add function
    Public Overloads Sub Add(ByVal key As TKey, ByVal value As TValue)
        ' Lets callers write Add(key, value) instead of building a KeyValuePair themselves; the
        ' base Add(pair) overload stays available too.
        Me.AddItem(key, value)
    End Sub

    'add a key value pair to the list
    Public Overloads Sub AddItem(ByVal key As TKey, ByVal value As TValue)
        Dim pair As New KeyValuePair(Of TKey, TValue)(key, value)
        MyBase.Add(pair)
    End Sub

    'find by key and return the value
    Public Overloads Function Value(ByVal key As String) As KeyValuePair(Of TKey, TValue)
        ' Returns the first pair whose key equals the string. With no match, the empty list's
        ' index 0 throws ArgumentOutOfRangeException.
        Return MyBase.FindAll(Function(item) item.Key.Equals(key))(0)
    End Function

    'find by key and return the list of values
    Public Overloads Function Values(ByVal key As String) As List(Of KeyValuePair(Of TKey, TValue))
        ' Returns an empty list, not Nothing, when no key matches.
        Return MyBase.FindAll(Function(item) item.Key.Equals(key))
    End Function

    'find by key 
    Public Overloads Function FindByKey(ByVal key As TKey) As List(Of KeyValuePair(Of TKey, TValue))
        Return MyBase.FindAll(Function(item) item.Key.Equals(key))
    End Function

    'find by value
    Public Overloads Function FindByValue(ByVal value As TValue) As List(Of KeyValuePair(Of TKey, TValue))
        ' Compares with the stored value's Equals, so a pair whose value is Nothing throws
        ' NullReferenceException.
        Return MyBase.FindAll(Function(item) item.Value.Equals(value))
    End Function

End Class

Public Class CXml_META_CONTROL
    Public Forms As New Hashtable()
End Class

Public Class CXml_FormVersions
    Public FormName As String
    Public Versions As New Hashtable()
End Class

Public Class CXml_FormVersion
    Public Version As String
    Public MetaControls As List(Of PairCollection(Of String, String)) = New List(Of PairCollection(Of String, String))
End Class

Public Class CXml_META_VALUE
    Public FormName As String
    Public Version As String
    Public MetaValues As List(Of PairCollection(Of String, String)) = New List(Of PairCollection(Of String, String))

    ''' <summary>
    ''' Builds one attribute set whose keys are the XmlSaveFileAttrName member names. For example,
    ''' MakeMetaValue("Width", "100", "Int") yields NAME=Width, VALUE=100, TYPE=Int, CTRL_TYPE="" in
    ''' that order.
    ''' </summary>
    Public Shared Function MakeMetaValue(Name As String, Val As String, Type As String, Optional CtrlType As String = "") As PairCollection(Of String, String)

        Dim oPair As New PairCollection(Of String, String)
        oPair.AddItem(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.NAME), Name)
        oPair.AddItem(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.VALUE), Val)
        oPair.AddItem(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.TYPE), Type)
        oPair.AddItem(System.Enum.GetName(GetType(XmlSaveFileAttrName), XmlSaveFileAttrName.CTRL_TYPE), CtrlType)

        Return oPair
    End Function

    ''' <summary>
    ''' Same four-pair layout as MakeMetaValue, but the keys are literal strings, the first key is
    ''' CONTROL instead of NAME, and the value may be any object.
    ''' </summary>
    Public Shared Function MakeCtrlValue(CONTROL As String, Val As Object, Type As String, Optional CTRL_TYPE As String = "") As PairCollection(Of String, Object)

        Dim oPair As New PairCollection(Of String, Object)
        oPair.AddItem("CONTROL", CONTROL)
        oPair.AddItem("VALUE", Val)
        oPair.AddItem("TYPE", Type)
        oPair.AddItem("CTRL_TYPE", CTRL_TYPE)

        Return oPair
    End Function

End Class

Public Class CMetaNameValueType
    Public MetaName As String = Nothing, Value As String = Nothing, Type As String = Nothing

    Public Sub New()
    End Sub
    Public Sub New(s_MetaName As String, s_Value As String, s_Type As String)
        Me.MetaName = s_MetaName : Me.Value = s_Value : Me.Type = s_Type
    End Sub

    ''' <summary>
    ''' Returns the first set whose first NAME pair equals MetaName, or Nothing if none does. A
    ''' matching set that lacks a VALUE or TYPE pair throws on the (0) index.
    ''' </summary>
    Public Shared Function FindMetaData(ByVal MetaValues As List(Of PairCollection(Of String, String)), ByVal MetaName As String) As CMetaNameValueType
        Dim oMetaData As CMetaNameValueType = Nothing
        For Each oPairCollection As PairCollection(Of String, String) In MetaValues
            Dim oNameValues As List(Of KeyValuePair(Of String, String)) = oPairCollection.FindByKey("NAME")

            If Not IsNothing(oNameValues) And oNameValues.Count > 0 Then
                If (oNameValues(0).Value = MetaName) Then
                    oMetaData = New CMetaNameValueType(oNameValues(0).Value, _
                                                       oPairCollection.FindByKey("VALUE")(0).Value, _
                                                       oPairCollection.FindByKey("TYPE")(0).Value)
                    Return oMetaData
                End If
            End If

        Next

        Return oMetaData

    End Function
End Class

'''<summary>
'''An error logging class
'''</summary>
Public Class VisLogger01

    Public Shared Function Log(ID As String, message As String) As Boolean

        Log = True
        Exit Function

    End Function

    Public Shared Function WriteException(ex As Exception) As Boolean

        WriteException = True
        Exit Function
    End Function

End Class

End Namespace
