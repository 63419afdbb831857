Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

' The COM-visible data types that the host passes in to Integration and gets back from it.

''' <summary>The provider integration the host chose, and its saved settings text (Nothing: none yet).</summary>
<ComVisible(True)>
Public Class Settings
    Public Property ProviderAssembly As New ProviderAssembly
    Public Property Value As String
End Class

<ComVisible(True)>
Public Class ProviderAssembly
    Public Property AssemblyName As String
    Public Property AssemblyFactoryName As String
    Public Property Description As String
End Class

<ComVisible(True)>
Public Class SetIntegrationProviderAssemblies
    Inherits Collection(Of ProviderAssembly)
End Class

<ComVisible(True)>
Public Class Vehicle
    Public Property Year As String
    Public Property Make As String
    Public Property Model As String
    Public Property VIN As String
End Class

<ComVisible(True)>
Public Class ShopInfo
    Public Property Name As String
    Public Property Account As String
    Public Property Telephone As String
End Class

''' <summary>A part line of a stock check or an order.</summary>
<ComVisible(True)>
Public Class OrderLine
    Public Property PartNumber As String
    Public Property Description As String
    Public Property Quantity As Decimal
    Public Property Price As Decimal
End Class

<ComVisible(True)>
Public Class StockLine
    Public Property PartNumber As String
    Public Property QuantityAvailable As Decimal
End Class

<ComVisible(True)>
Public Class PlaceStockCheckRequest
    Public Property Lines As New List(Of OrderLine)
End Class

<ComVisible(True)>
Public Class PlaceStockCheckResponse
    Public Property Lines As New List(Of StockLine)
End Class

<ComVisible(True)>
Public Class PlaceOrderRequest
    Public Property Vehicle As Vehicle
    Public Property ShopInfo As ShopInfo
    Public Property Lines As New List(Of OrderLine)
End Class

''' <summary>The host's own data for an exported part, filled in by the host.</summary>
<ComVisible(True)>
Public Class InventoryItem
    Public Property PartNumber As String
    Public Property Description As String
    Public Property InventoryID As Integer
End Class

<ComVisible(True)>
Public Class ExportItem
    Public Property PartNumber As String
    Public Property Description As String
    Public Property Quantity As Decimal
    Public Property Price As Decimal
    Public Property IsLabour As Boolean
    Public Property Hours As Decimal
    Public Property InventoryID As Integer
End Class

<ComVisible(True)>
Public Class ExportItems
    Inherits Collection(Of ExportItem)
End Class
