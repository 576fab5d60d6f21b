' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.IO
Imports System.Xml.Linq

Namespace LorlaVel.VSFramework.Base.Configuration
    ''' <summary>
    ''' Key/value settings of one level, kept in a plain XML file named after the class
    ''' (&lt;settings&gt;&lt;setting key="..." value="..."/&gt;&lt;/settings&gt;) in Folder(level).
    ''' </summary>
    Public Class Settings
        Public Enum Level
            Machine
            User
        End Enum

        Private ReadOnly _level As Level
        Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal level As Level)
            _level = level
        End Sub

        ''' <summary>The settings folder: $LORLAVEL_SETTINGS, else the common (Machine) or the user's (User) application data folder, under lorlaVel/POSConnector.</summary>
        Public Shared Function Folder(ByVal level As Level) As String
            Dim configured = Environment.GetEnvironmentVariable("LORLAVEL_SETTINGS")
            If Not String.IsNullOrEmpty(configured) Then Return configured
            Dim root = Environment.GetFolderPath(If(level = Level.Machine, Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolder.ApplicationData))
            Return Path.Combine(root, "lorlaVel", "POSConnector")
        End Function

        Public ReadOnly Property FileName As String
            Get
                Return Path.Combine(Folder(_level), Me.GetType().Name & ".xml")
            End Get
        End Property

        Public Sub Load()
            _values.Clear()
            If Not File.Exists(FileName) Then Return
            For Each setting In XDocument.Load(FileName).Root.Elements("setting")
                _values(CStr(setting.Attribute("key"))) = CStr(setting.Attribute("value"))
            Next
        End Sub

        Public Sub Save()
            Directory.CreateDirectory(Path.GetDirectoryName(FileName))
            Dim doc As New XElement("settings", _values.Select(Function(kv) New XElement("setting", New XAttribute("key", kv.Key), New XAttribute("value", kv.Value))))
            doc.Save(FileName)
        End Sub

        ''' <summary>The stored value converted to the type of defaultValue, or defaultValue when none is stored.</summary>
        Public Function GetValue(ByVal key As String, ByVal defaultValue As Object) As Object
            Dim stored As String = Nothing
            If Not _values.TryGetValue(key, stored) Then Return defaultValue
            If defaultValue Is Nothing Then Return stored
            If TypeOf defaultValue Is [Enum] Then Return [Enum].Parse(defaultValue.GetType(), stored)
            Return Convert.ChangeType(stored, defaultValue.GetType(), Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Sub SetValue(ByVal key As String, ByVal value As Object)
            _values(key) = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Sub
    End Class
End Namespace
