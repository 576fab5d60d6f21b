' XML-serializable description of a status window: a title property name, an array of fields each
' with an id, label, display format, CSS class and property name, and a logo with a URL and a
' size. All four classes are plain data holders with public parameterless constructors, which
' XmlSerializer needs. Their attributes map members to element names such as ID, URL, Property and
' the Fields/Field array.
Imports System.Web.HttpUtility
Imports System.Xml.Serialization
Namespace LorlaVel.RMSHooks
''' <summary>
''' The root element must be StatusMetaData in this namespace, or XmlSerializer rejects the document
''' when deserializing it.
''' </summary>
<XmlRoot("StatusMetaData", Namespace:="http://www.statuswindow.example/2005/1/StatusWindow")> _
<XmlType("StatusMetaData")> _
Public Class StatusMetaData
    ''' <summary>
    ''' Holds the same namespace text as the XmlRoot attribute above.
    ''' </summary>
    Public Const XmlNamespace As String = "http://www.statuswindow.example/2005/1/StatusWindow"
    Private _titleMetaData As TitleMetaData
    Private _rgFieldMetaData() As FieldMetaData
    Private _logoMetaData As LogoMetaData
    Public Sub New()
    End Sub
    Public Property Title() As TitleMetaData
        Get
            Return _titleMetaData
        End Get
        Set(ByVal Value As TitleMetaData)
            _titleMetaData = Value
        End Set
    End Property
    ''' <summary>
    ''' Written as a Fields element that wraps one Field element per entry; a null array writes no
    ''' Fields element at all.
    ''' </summary>
    <XmlArray("Fields"), XmlArrayItem("Field")> _
    Public Property FieldMetaDataArray() As FieldMetaData()
        Get
            Return _rgFieldMetaData
        End Get
        Set(ByVal Value As FieldMetaData())
            _rgFieldMetaData = Value
        End Set
    End Property
    Public Property Logo() As LogoMetaData
        Get
            Return _logoMetaData
        End Get
        Set(ByVal value As LogoMetaData)
            _logoMetaData = value
        End Set
    End Property
End Class
Public Class TitleMetaData
    Private _property As String
    ''' <summary>
    ''' Serialized under the element name Property rather than PropertyName.
    ''' </summary>
    <XmlElement("Property")> _
    Public Property PropertyName() As String
        Get
            Return _property
        End Get
        Set(ByVal value As String)
            _property = value
        End Set
    End Property
    Public Sub New()
    End Sub
End Class
Public Class FieldMetaData
    Private _fieldId As Integer
    Private _label As String
    Private _property As String
    Private _displayFormat As String
    Private _cssClass As String
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Serialized under the element name ID.
    ''' </summary>
    <XmlElement("ID")> _
    Public Property FieldId() As Integer
        Get
            Return _fieldId
        End Get
        Set(ByVal value As Integer)
            _fieldId = value
        End Set
    End Property
    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property
    Public Property CssClass() As String
        Get
            Return _cssClass
        End Get
        Set(ByVal value As String)
            _cssClass = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by _displayFormat and serialized under the element name Format.
    ''' </summary>
    Public Property Format() As String
        Get
            Return _displayFormat
        End Get
        Set(ByVal value As String)
            _displayFormat = value
        End Set
    End Property
    <XmlElement("Property")> _
    Public Property PropertyName() As String
        Get
            Return _property
        End Get
        Set(ByVal value As String)
            _property = value
        End Set
    End Property
End Class
Public Class LogoMetaData
    ''' <summary>
    ''' The constructor applies 100 by 75. XmlSerializer builds the object first and then sets only
    ''' the elements present, so a logo with no Width or Height keeps these values.
    ''' </summary>
    Private Const DefaultWidth As Integer = 100
    Private Const DefaultHeight As Integer = 75
    Private _url As String
    Private _width As Integer
    Private _height As Integer

    Public Sub New()
        _width = DefaultWidth
        _height = DefaultHeight
    End Sub
    <XmlElement("URL")> _
    Public Property Url() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property

    ''' <summary>
    ''' Has no access modifier, so it is Public by default and is serialized as Width.
    ''' </summary>
    Property Width() As Int32
        Get
            Return _width
        End Get
        Set(ByVal value As Int32)
            _width = value
        End Set
    End Property

    Property Height() As Int32
        Get
            Return _height
        End Get
        Set(ByVal value As Int32)
            _height = value
        End Set
    End Property
End Class
End Namespace
