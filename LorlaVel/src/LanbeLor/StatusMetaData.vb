Imports System.Xml.Serialization
Imports GARLAVEX.RetailFramework

Namespace LanbeLor
''' <summary>
''' XmlRoot and XmlType bind this class to the StatusMetaData element in the StatusWindow namespace;
''' XmlNamespace holds the same string, so keep the two in step.
''' </summary>
<XmlRoot("StatusMetaData", _
Namespace:="http://www.teldalix.com/2005/1/StatusWindow"), _
XmlType("StatusMetaData")> _
Public Class StatusMetaData
    Public Const XmlNamespace As String = "http://www.teldalix.com/2005/1/StatusWindow"
    Private _titleMetaData As TitleMetaData
    ''' <summary>
    ''' The field array stays Nothing until it is assigned or deserialized.
    ''' </summary>
    Private _rgFieldMetaData As FieldMetaData()
    Private _logoMetaData As LogoMetaData

    Public Property Title() As TitleMetaData
        Get
            Return _titleMetaData
        End Get
        Set(ByVal Value As TitleMetaData)
            Me._titleMetaData = Value
        End Set
    End Property

    ''' <summary>
    ''' Serializes as one Fields element wrapping a Field element per entry; a Nothing array writes
    ''' no Fields element at all.
    ''' </summary>
    <XmlArray("Fields"), XmlArrayItem("Field")> _
    Public Property FieldMetaDataArray() As FieldMetaData()
        Get
            Return _rgFieldMetaData
        End Get
        Set(ByVal Value As FieldMetaData())
            Me._rgFieldMetaData = Value
        End Set
    End Property

    Public Property Logo() As LogoMetaData
        Get
            Return _logoMetaData
        End Get
        Set(ByVal Value As LogoMetaData)
            Me._logoMetaData = Value
        End Set
    End Property
End Class

''' <summary>
''' Names the property that supplies the status title, written as a Property element.
''' </summary>
Public Class TitleMetaData
    Private _property As String

    <XmlElement("Property")> _
    Public Property PropertyName() As String
        Get
            Return _property
        End Get
        Set(ByVal Value As String)
            Me._property = Value
        End Set
    End Property

    Sub New()
        ' Starts the String field from a newly constructed BusinessString, so its initial value
        ' depends on how that type converts to String.
        Me._property = New BusinessTypes.BusinessString()
    End Sub
End Class

''' <summary>
''' One status field, read or written as ID, Label, Property, Format and CssClass elements.
''' </summary>
Public Class FieldMetaData
    Private _fieldId As Integer
    Private _label As String
    Private _property As String
    Private _displayFormat As String
    Private _cssClass As String

    Sub New()
        ' The Integer field is initialized from a new BusinessId, so its starting value comes from
        ' that type's conversion to Integer.
        Me._fieldId = New BusinessTypes.BusinessId()
    End Sub

    <XmlElement("ID")> _
    Public Property FieldId() As Integer
        Get
            Return _fieldId
        End Get
        Set(ByVal Value As Integer)
            Me._fieldId = Value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            Me._label = value
        End Set
    End Property

    Public Property CssClass() As String
        Get
            Return _cssClass
        End Get
        Set(ByVal value As String)
            Me._cssClass = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in _displayFormat but serialized under the property name, as a Format element.
    ''' </summary>
    Public Property Format() As String
        Get
            Return Me._displayFormat
        End Get
        Set(ByVal value As String)
            Me._displayFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same Property element name as TitleMetaData, so both map a property name the same
    ''' way.
    ''' </summary>
    <XmlElement("Property")> _
    Public Property PropertyName() As String
        Get
            Return _property
        End Get
        Set(ByVal Value As String)
            Me._property = Value
        End Set
    End Property
End Class

''' <summary>
''' Field initializers run before the serializer assigns values, so a logo with no Width or Height
''' element keeps 100 by 75.
''' </summary>
Public Class LogoMetaData
    Private Const DefaultWidth As Integer = 100
    Private Const DefaultHeight As Integer = 75
    Private _url As String
    Private _width As Integer = DefaultWidth
    Private _height As Integer = DefaultHeight

    ''' <summary>
    ''' Written as an uppercase URL element instead of Url.
    ''' </summary>
    <XmlElement("URL")> _
    Public Property Url() As String
        Get
            Return Me._url
        End Get
        Set(ByVal Value As String)
            Me._url = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal Value As Integer)
            Me._width = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal Value As Integer)
            Me._height = Value
        End Set
    End Property
End Class
End Namespace
