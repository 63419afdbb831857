Imports System.Drawing
Imports AIOnlineOrdering.Messages

''' <summary>
''' The hub window as Integration drives it: the calls it makes and the events it handles.
''' </summary>
Public Interface IHUBViewController
    ''' <summary>
    ''' HUBViewController raises this when the user closes the window, not when CloseCatalog does.
    ''' </summary>
    Event CloseHUB()
    Event ShowIntegrationCatalogClick()
    Event CloseIntegrationCatalogClick()
    ''' <summary>
    ''' The handler sets the ByRef flag to True to enable exporting parts to the repair order; it
    ''' starts False.
    ''' </summary>
    Event ROStatusOn(ByRef bEnableROExport As Boolean)
    Event ExportPartsToRepairOrder(ByVal items As AIOICOM_REF.ExportItems)
    Event ExportLabourToRepairOrder(ByVal items As AIOICOM_REF.ExportItems)
    Event ExportPartsToInventory(ByVal items As AIOICOM_REF.ExportItems)
    ''' <summary>
    ''' The handler fills the ByRef response; one left Nothing makes the caller skip showing any
    ''' result.
    ''' </summary>
    Event PlaceStockCheck(ByVal StockCheckRequest As StockCheckRequest, ByRef StockCheckResponse As StockCheckResponse)
    Event ValidateOrder(ByVal OrderRequest As PlaceOrderRequest, ByRef ValidateOrderResp As ValidateOrderResponse)
    Event PlaceOrderRequest(ByVal OrderRequest As PlaceOrderRequest, ByRef OrderResponse As PlaceOrderResponse)

    ''' <summary>
    ''' Must come before PlaceOrder and ExportFromIntegration, which fill the grid of the window
    ''' this creates.
    ''' </summary>
    Sub ShowHUB(ByVal caption As String, ByVal description As String, ByVal mode As HUBView.eViewMod, ByVal size As Size, ByVal owner As Object)
    Sub PlaceOrder(ByVal request As AIOICOM_REF.PlaceOrderRequest)
    ''' <summary>
    ''' Adds to the lines already shown instead of replacing them.
    ''' </summary>
    Sub ExportFromIntegration(ByVal items As AIOICOM_REF.ExportItems)
    Sub CloseCatalog()
    Sub DisposeHUBController()
End Interface
