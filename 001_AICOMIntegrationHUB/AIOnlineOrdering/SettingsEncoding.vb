Imports System.Xml.Linq

Namespace Encoding

    ''' <summary>Settings as XML: &lt;Settings&gt;&lt;Setting Name="…"&gt;value&lt;/Setting&gt;…&lt;/Settings&gt;.</summary>
    Public Class SettingsEncodingStrategyXML
        Implements ISettingsEncodingStrategy

        Public Function Decode(ByVal stream As IO.Stream) As IntegrationSettings Implements ISettingsEncodingStrategy.Decode
            Dim settings As New IntegrationSettings
            ' Reads only the root's direct Setting elements; each needs a Name attribute, or
            ' Attribute returns Nothing and reading its Value throws.
            For Each e As XElement In XDocument.Load(stream).Root.Elements("Setting")
                ' Indexer assignment means a repeated Name keeps the last value, for example
                ' Name="A" with 1, then Name="A" with 2, gives A = 2.
                settings(e.Attribute("Name").Value) = e.Value
            Next
            Return settings
        End Function

        Public Sub Encode(ByVal settings As IntegrationSettings, ByVal stream As IO.Stream) Implements ISettingsEncodingStrategy.Encode
            ' One Setting element per dictionary entry, in the dictionary's enumeration order,
            ' which is the shape Decode reads back.
            Dim doc As New XDocument(New XElement("Settings", settings.Select(Function(kv) New XElement("Setting", New XAttribute("Name", kv.Key), kv.Value))))
            doc.Save(stream)
        End Sub
    End Class

End Namespace
