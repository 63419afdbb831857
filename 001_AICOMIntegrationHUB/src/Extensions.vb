Imports System.Runtime.CompilerServices
Imports AIOnlineOrdering
Imports AIOnlineOrdering.Messages

''' <summary>Conversions between the host's COM types and the provider framework's messages.</summary>
Public Module Extensions

    ''' <summary>
    ''' Copies each request line's part number, description, quantity and price into a new Part. No
    ''' other field is set here, and an empty request gives a DTO with no lines.
    ''' </summary>
    <Extension()>
    Public Function ToDTOStockCheckRequest(ByVal request As AIOICOM_REF.PlaceStockCheckRequest) As StockCheckRequest
        Dim dto As New StockCheckRequest
        For Each line As AIOICOM_REF.OrderLine In request.Lines
            dto.Lines.Add(New Part With {.PartNumber = line.PartNumber, .Description = line.Description, .Quantity = line.Quantity, .Price = line.Price})
        Next
        Return dto
    End Function

    ''' <summary>
    ''' Keeps the response's line order and copies only part number and available quantity, so the
    ''' host reads the answers in the order the provider gave them.
    ''' </summary>
    <Extension()>
    Public Function ToCOMStockCheckResponse(ByVal response As StockCheckResponse) As AIOICOM_REF.PlaceStockCheckResponse
        Dim com As New AIOICOM_REF.PlaceStockCheckResponse
        For Each line As StockLine In response.Lines
            com.Lines.Add(New AIOICOM_REF.StockLine With {.PartNumber = line.PartNumber, .QuantityAvailable = line.QuantityAvailable})
        Next
        Return com
    End Function

    ''' <summary>The host's settings text, as the stream the XML strategy reads.</summary>
    <Extension()>
    Public Function SettingsToStream(ByVal settings As String) As IO.Stream
        ' Encodes as UTF-8 with no byte-order mark. A Nothing settings string makes GetBytes throw
        ' before any stream exists.
        Return New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(settings))
    End Function

    ''' <summary>The same XML as SettingsEncodingStrategyXML writes, as text for the host to keep.</summary>
    <Extension()>
    Public Function SettingsToString(ByVal settings As IntegrationSettings) As String
        Using stream As New IO.MemoryStream
            ' Uses the same XML encoder whose output SettingsToStream hands back for reading, so
            ' text saved from here can be loaded again.
            Call New Encoding.SettingsEncodingStrategyXML().Encode(settings, stream)
            ' The encoder may write a UTF-8 byte-order mark, which GetString keeps as a leading
            ' U+FEFF character; trimming it keeps the stored text starting at the XML itself.
            Return System.Text.Encoding.UTF8.GetString(stream.ToArray()).TrimStart(ChrW(&HFEFF))
        End Using
    End Function

    <Extension()>
    Public Function ToCOMProviderAssembly(ByVal integration As IntegrationProvider.IntegrationAssembly) As AIOICOM_REF.ProviderAssembly
        ' FactoryName becomes AssemblyFactoryName. This ProviderAssembly is what the host later
        ' passes back inside Settings to Create.
        Return New AIOICOM_REF.ProviderAssembly With {.AssemblyName = integration.AssemblyName, .AssemblyFactoryName = integration.FactoryName, .Description = integration.Description}
    End Function

End Module
