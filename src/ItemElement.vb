Imports System

''' <summary>
''' Plain holder of text values; every field starts as an empty string, so the getters return ""
''' rather than Nothing until a setter assigns Nothing.
''' </summary>
Public Class ItemElement

    ''' <summary>
    ''' The ten backing fields are independent of one another; no property reads or changes any
    ''' other field, so the order in which setters are called never matters.
    ''' </summary>
    Dim _NodeName As String = ""
    Dim _ExtTag As String = ""
    Dim _Type As String = ""
    Dim _File As String = ""
    Dim _Name As String = ""
    Dim _Description As String = ""
    Dim _JobType As String = ""
    Dim _ClassName As String = ""
    Dim _Title As String = ""
    Dim _ProgramVersion As String = ""

    ''' <summary>
    ''' Field initializers run during construction before this empty body, so a new instance already
    ''' holds "" in all ten fields.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Setters store the value exactly as given, with no trimming, case change or validation;
    ''' assigning " A " makes the getter return " A ".
    ''' </summary>
    Public Property NodeName() As String
        Get
            Return _NodeName
        End Get
        Set(ByVal value As String)
            _NodeName = value
        End Set
    End Property

    Public Property ExtTag() As String
        Get
            Return _ExtTag
        End Get
        Set(ByVal value As String)
            _ExtTag = value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' Holds text only; nothing in this class opens, checks or resolves it as a path.
    ''' </summary>
    Public Property File() As String
        Get
            Return _File
        End Get
        Set(ByVal value As String)
            _File = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as given text; nothing here parses or compares it as a version number.
    ''' </summary>
    Public Property ProgramVersion() As String
        Get
            Return Me._ProgramVersion
        End Get
        Set(ByVal value As String)
            _ProgramVersion = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property JobType() As String
        Get
            ' The Me. qualifier here and in the later getters reads the same field an unqualified
            ' name would, so behavior matches the other properties.
            Return Me._JobType
        End Get
        Set(ByVal value As String)
            _JobType = value
        End Set
    End Property
    Public Property ClassName() As String
        Get
            Return Me._ClassName
        End Get
        Set(ByVal value As String)
            _ClassName = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other properties, Title has no default beyond "" and no link to Name or
    ''' Description, so each must be set on its own.
    ''' </summary>
    Public Property Title() As String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

End Class
