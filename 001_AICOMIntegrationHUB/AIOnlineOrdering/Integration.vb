Imports AIOnlineOrdering.Events
Imports AIOnlineOrdering.Messages

''' <summary>
''' What a supplier integration implements. A provider raises Export with the lines chosen in its
''' catalogue and SettingsChanged when the user saves its settings.
''' </summary>
Public MustInherit Class Integration
    Public Event Export(ByVal sender As Object, ByVal e As ExportEventArgs)
    Public Event SettingsChanged(ByVal sender As Object, ByVal e As SettingsChangedEventArgs)

    Public MustOverride Sub ShowCatalog(ByVal request As ShowCatalogRequest)
    Public MustOverride Function StockCheck(ByVal request As StockCheckRequest) As StockCheckResponse
    Public MustOverride Function PlaceOrder(ByVal request As PlaceOrderRequest) As PlaceOrderResponse
    Public MustOverride Function ValidateOrder(ByVal request As PlaceOrderRequest) As ValidateOrderResponse
    Public MustOverride Sub ShowSettings()

    Protected Sub OnExport(ByVal cart As List(Of Part))
        RaiseEvent Export(Me, New ExportEventArgs(cart))
    End Sub

    Protected Sub OnSettingsChanged(ByVal settings As IntegrationSettings)
        RaiseEvent SettingsChanged(Me, New SettingsChangedEventArgs(settings))
    End Sub
End Class

''' <summary>
''' A provider assembly's factory: a public class with a parameterless constructor, named by its
''' full type name in the host's settings.
''' </summary>
Public Interface IIntegrationFactory
    ReadOnly Property Description As String
    Function CreateIntegration(ByVal request As SettingsRequest) As Integration
End Interface

''' <summary>A provider's settings: named values, kept by the host as text between sessions.</summary>
Public Class IntegrationSettings
    Inherits Dictionary(Of String, String)
End Class

Public Interface ISettingsEncodingStrategy
    Function Decode(ByVal stream As IO.Stream) As IntegrationSettings
    Sub Encode(ByVal settings As IntegrationSettings, ByVal stream As IO.Stream)
End Interface

''' <summary>Hands the provider its saved settings; a Nothing stream gives empty settings.</summary>
Public Class SettingsRequest
    Public ReadOnly Property Settings As IntegrationSettings
    Public ReadOnly Property Strategy As ISettingsEncodingStrategy

    Public Sub New(ByVal stream As IO.Stream, ByVal strategy As ISettingsEncodingStrategy)
        Me.Strategy = strategy
        Settings = If(stream Is Nothing, New IntegrationSettings, strategy.Decode(stream))
    End Sub
End Class
