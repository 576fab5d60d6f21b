' Looks in the problem text of a compliance result for a suggested shipping address, then renders
' the whole result as HTML in the status area. When a match gives a non-empty city, state and zip,
' the suggested street, city, state and zip are copied into the public fields and the accept
' button is turned on. The status message, ship alerts and problems are then wrapped in one
' Compliance XML document. That document is transformed with Compliance.xslt from the client
' configuration folder, and the output stream becomes the content of statusArea.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace LanbeLor
Public Class ComplianceAlert
    Public Result As GARLAVEX.RetailFramework.CentralWebService.CComplianceOut
    Public Address1 As String
    Public City As String
    Public State As String
    Public ZipCode As String

    Private Sub ComplianceAlert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The suggestion is HTML-encoded inside Description, so the pattern matches the literal
        ' &lt;br&gt; separators. The line after the street must hold city, state and zip separated
        ' by commas.
        Dim pattern As New Regex( _
                                "\<Problems\>" & _
                                    "((\<Problem\>" & _
                                        ".+" & _
                                            "\<Description\>" & _
                                                "Shipping\saddress\sis\sincorrect\.&lt;br&gt;" & _
                                                    "&lt;u&gt;Suggestion:&lt;\/u&gt;" & _
                                                    "&lt;br&gt;" & _
                                                    "(?<Address>.+)" & _
                                                    "&lt;br&gt;" & _
                                                    "(?<City>.+)\s*,\s*(?<State>.+)\s*,\s*(?<Zip>.+)" & _
                                                    "&lt;br&gt;" & _
                                            "\<\/Description\>" & _
                                        "\<\/Problem\>)*" & _
                                    "|(\<Problem\>.+\<\/Problem\>)*)*" & _
                                "\<\/Problems\>", _
                                RegexOptions.Multiline Or _
                                RegexOptions.IgnorePatternWhitespace Or _
                                RegexOptions.ExplicitCapture)
        ' Each match that has all three groups filled overwrites the four fields, so if more than
        ' one qualifies, the last one wins.
        Dim matches As MatchCollection = pattern.Matches(Result.Problems)
        If Not matches Is Nothing Then
            For Each match As Match In matches
                ' A match taken through the second alternative leaves the named groups empty, so
                ' it is skipped and the accept button stays as it was.
                If match.Groups("City").Value.Length > 0 And match.Groups("State").Value.Length > 0 And match.Groups("Zip").Value.Length > 0 Then
                    Address1 = match.Groups("Address").Value
                    City = match.Groups("City").Value
                    State = match.Groups("State").Value
                    ZipCode = match.Groups("Zip").Value
                    btnAccept.Enabled = True
                End If
            Next
        End If

        Dim stylesheet As String = Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.ClientConfigPath, "Compliance.xslt")

        Dim sw As New StringWriter()
        Dim writer As XmlWriter = New XmlTextWriter(sw)
        writer.WriteStartDocument()
        writer.WriteStartElement("Compliance", "")
        writer.WriteElementString("Status", Result.StatusMsg)
        ' WriteRaw inserts ShipAlerts and Problems unescaped. They must already be well-formed XML
        ' fragments, and the stylesheet sees them as children of Compliance after Status.
        writer.WriteRaw(Result.ShipAlerts)
        writer.WriteRaw(Result.Problems)
        ' WriteEndDocument also closes the still-open Compliance element.
        writer.WriteEndDocument()
        writer.Flush()
        writer.Close()

        Dim stream As New MemoryStream()
        Dim xr As XmlReader = New XmlTextReader(New StringReader(sw.ToString))
        ' With no resolver on the reader, no external resources are fetched while the generated
        ' document is parsed.
        CType(xr, XmlTextReader).XmlResolver = Nothing

        Dim xsl As New System.Xml.Xsl.XslCompiledTransform
        ' XsltSettings(False, True) turns off the document() function and turns on embedded
        ' script; the XmlUrlResolver is used to resolve the stylesheet's includes and imports.
        xsl.Load(stylesheet, New System.Xml.Xsl.XsltSettings(False, True), New XmlUrlResolver)
        xsl.Transform(xr, Nothing, stream)
        ' The stream is rewound so that the browser control reads the transform output from its
        ' start.
        stream.Position = 0

        statusArea.DocumentStream = stream
    End Sub
End Class
End Namespace
