' COM-visible facade that lets a COM client drive an online-ordering integration provider through
' a catalog viewer hub. Create loads the provider from the client's settings and stores the
' settings and vehicle that later calls read, so it must run first. ShowCatalog and PlaceOrder
' open the hub viewer, whose order, stock-check and validate requests are completed with the
' stored vehicle and shop info and forwarded to the provider. Exports, inventory lookups and
' settings changes are relayed back to the COM client as events. When the hub closes, both viewer
' and provider are dropped, so the next Create loads the provider again.
Imports AIOnlineOrdering
Imports AIOnlineOrdering.Events
Imports AIOnlineOrdering.Messages
Imports AIOnlineOrdering.Encoding
Imports AICOMIntegrationHUB.Extensions
Imports HUBCatalogViewer

Imports System.Drawing



<ComClass(Integration.ClassId, Integration.InterfaceId, Integration.EventsId)> _
Public Class Integration
    Implements IDisposable

    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "5c3c9036-2f90-4a85-873e-1cf434d4068d"
    Public Const InterfaceId As String = "11973096-3cf4-4a8c-9489-9477f16878a5"
    Public Const EventsId As String = "f413c881-5a6a-4458-85e5-a2fc1bc69ff2"
    ' These events are exposed to COM clients.
    Public Event ROStatusOn(ByRef bEnableROExport As Boolean)
    Public Event ShopInfo(ByRef ShopInfo As AIOICOM_REF.ShopInfo)
    Public Event ExportPartsToRepairOrder(ByVal items As AIOICOM_REF.ExportItems)
    Public Event ExportLabourToRepairOrder(ByVal items As AIOICOM_REF.ExportItems)
    Public Event ExportPartsToInventory(ByVal items As AIOICOM_REF.ExportItems)
    Public Event SettingsChanged(ByVal Settings As String)
    Public Event GetInventoryItem(ByRef InventoryItem As AIOICOM_REF.InventoryItem)
#Region " Integration component objects "
    ''' <summary>
    ''' The provider and the viewer are created on demand and set to Nothing on close, while the
    ''' data mapper lives as long as this object.
    ''' </summary>
    Dim WithEvents AIIntegration As AIOnlineOrdering.Integration
    Dim WithEvents DataMappingController As DataMapping
    Dim WithEvents HUBViewController As IHUBViewController
#End Region



    Sub New()
        MyBase.New()
        DataMappingController = New DataMapping()
    End Sub


#Region " SCM Catalog view "
    ''' <summary>
    ''' Creates the viewer only if none is open, so repeated calls reuse one hub; it reads
    ''' _settings, so Create must have run before.
    ''' </summary>
    Private Sub InitHUB(ByVal InitMod As HUBCatalogViewer.HUBView.eViewMod, Optional ByVal owner As Object = Nothing)
        If HUBViewController Is Nothing Then
            HUBViewController = New HUBCatalogViewer.HUBViewController()
        End If
        Dim refWindow As Object
        ' The owner is taken as a numeric window handle: CLng converts it and WindowWrapper wraps
        ' it, so the hub opens owned by the client's window.
        If Not owner Is Nothing Then
            refWindow = New WindowWrapper(New IntPtr(CLng(owner)))
        Else
            refWindow = owner
        End If
        HUBViewController.ShowHUB(String.Format("Integration ({0})", _settings.ProviderAssembly.AssemblyName), _
                                  _settings.ProviderAssembly.Description, InitMod, New Size(993, 480), refWindow)
    End Sub

    'Sub - Show the SCM catalog
    Public Sub ShowCatalog(Optional ByVal owner As Object = Nothing)

        InitHUB(HUBCatalogViewer.HUBView.eViewMod.CatalogExplorerMod, owner)

        ' Without a stored vehicle the request is built with no vehicle.
        Dim m As Messages.ShowCatalogRequest
        If Not _vehicle Is Nothing Then
            m = New Messages.ShowCatalogRequest(_vehicle)
        Else
            m = New Messages.ShowCatalogRequest()
        End If
        m.CatalogSize = New System.Drawing.Size(1000, 800)

        ' The caption joins the provider's description and assembly name, for example "Parts
        ' Integration (ProviderX)".
        If Not _settings Is Nothing Then
            With m
                .CatalogCaption = String.Format("{0} Integration ({1})", _
                                               _settings.ProviderAssembly.Description, _
                                               _settings.ProviderAssembly.AssemblyName)
            End With
        End If
        AIIntegration.ShowCatalog(m)
    End Sub
#End Region


#Region " Get Integration "

    Dim _settings As AIOICOM_REF.Settings
    Dim _vehicle As AIOICOM_REF.Vehicle
    Dim _shopinfo As AIOICOM_REF.ShopInfo
    ''' <summary>
    ''' The provider is loaded only while none exists, so a later Create with other settings keeps
    ''' the loaded provider but still replaces the stored settings and vehicle.
    ''' </summary>
    Private Sub GetInstance(ByVal settings As AIOICOM_REF.Settings, ByVal vehicle As AIOICOM_REF.Vehicle)
        If AIIntegration Is Nothing Then
            init(settings)
        End If
        _settings = settings
        _vehicle = vehicle
    End Sub
#End Region

    'sub - for getting new instance Integration.
    Public Sub Create(ByVal settings As AIOICOM_REF.Settings, ByVal vehicle As AIOICOM_REF.Vehicle)
        GetInstance(settings, vehicle)
    End Sub
    'Function - Check for stock for this line - part.
    Public Function StockCheck(ByVal PlaceStockCheckRequest As AIOICOM_REF.PlaceStockCheckRequest) As AIOICOM_REF.PlaceStockCheckResponse
        ' The COM request is mapped to the provider's message type, sent, and the reply mapped
        ' back; this needs a provider loaded by Create.
        Return AIIntegration.StockCheck(PlaceStockCheckRequest.ToDTOStockCheckRequest()).ToCOMStockCheckResponse()
    End Function
    'Sub - Order Request for a few parts.
    Public Sub PlaceOrder(ByVal orderrequest As AIOICOM_REF.PlaceOrderRequest, Optional ByVal owner As Object = Nothing)
        InitHUB(HUBCatalogViewer.HUBView.eViewMod.OrderPartsMod, owner)


        ' Storing the request's shop info here means GetShopInfo returns it and does not raise the
        ' ShopInfo event for this order.
        With orderrequest
            _vehicle = .Vehicle
            _shopinfo = .ShopInfo
        End With


        HUBViewController.PlaceOrder(orderrequest)

    End Sub

    'sub - close the catalog.
    Public Sub CloseCatalog()
        ' The viewer is closed, disposed and released, so the next InitHUB builds a new one.
        If Not HUBViewController Is Nothing Then
            HUBViewController.CloseCatalog()
            HUBViewController.DisposeHUBController()
            HUBViewController = Nothing
        End If
    End Sub
    'sub - Show the settings dialog.
    Public Sub ShowSettings()
        Try

            ' A provider error is shown in a message box rather than passed to the COM caller.
            AIIntegration.ShowSettings()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub
    'Sub init the application settings.
    Private Sub init(ByVal settingsCOM As AIOICOM_REF.Settings)
        'for extracting byte array from xml string.
        Dim stream As IO.Stream = Nothing
        ' With no settings value the stream stays Nothing and the request is built from it as is.
        If Not settingsCOM.Value Is Nothing Then
            stream = settingsCOM.Value.SettingsToStream()
        End If
        Dim settingRequest As New SettingsRequest(stream, New SettingsEncodingStrategyXML())
        ' The provider is found by assembly and factory name and receives the settings decoded as
        ' XML.
        AIIntegration = IntegrationProvider.getIntegration(settingsCOM.ProviderAssembly.AssemblyName, settingsCOM.ProviderAssembly.AssemblyFactoryName, settingRequest)
    End Sub
    'Function return all Integration providers.
    Public Function GetAvailableIntegrations() As AIOICOM_REF.SetIntegrationProviderAssemblies
        ' Each provider assembly is converted to its COM form, keeping the list order.
        Dim IntegrationList As List(Of IntegrationProvider.IntegrationAssembly) = IntegrationProvider.GetAvailableIntegrations
        Dim ComList As New AIOICOM_REF.SetIntegrationProviderAssemblies

        For Each obj As IntegrationProvider.IntegrationAssembly In IntegrationList
            ComList.Add(obj.ToCOMProviderAssembly)
        Next
        Return ComList
    End Function
#Region " Ai Integration object events, export "
    'event when integration provider export item/s to hub.
    Private Sub AIIntegration_Export(ByVal sender As Object, ByVal e As ExportEventArgs) Handles AIIntegration.Export
        ' An export opens the hub in catalog mode if needed, maps the provider's cart to COM
        ' export items and hands them to the viewer.
        InitHUB(HUBCatalogViewer.HUBView.eViewMod.CatalogExplorerMod)
        Dim obj As AIOICOM_REF.ExportItems = DataMappingController.exportToCOM(e.Cart)
        HUBViewController.ExportFromIntegration(obj)
    End Sub
    'event when settings changed and save.
    Private Sub AIIntegration_SettingsChanged(ByVal sender As Object, ByVal e As SettingsChangedEventArgs) Handles AIIntegration.SettingsChanged
        ' The provider's new settings are serialized to a string, so the COM client can persist
        ' them.
        RaiseEvent SettingsChanged(e.Settings.SettingsToString())
    End Sub
#End Region


#Region " HUBController Listener "

    ''' <summary>
    ''' The ByRef item lets the COM client fill in inventory data that returns to the data mapper.
    ''' </summary>
    Private Sub DataMapping_GetInventory(ByRef InventoryItem As AIOICOM_REF.InventoryItem) Handles DataMappingController.GetInventory
        RaiseEvent GetInventoryItem(InventoryItem)
    End Sub


    ''' <summary>
    ''' Dropping the provider as well means a later Create calls init again.
    ''' </summary>
    Private Sub HUBViewController_CloseHUB() Handles HUBViewController.CloseHUB
        HUBViewController = Nothing
        AIIntegration = Nothing
    End Sub

    ''' <summary>
    ''' Shop info is asked of the COM client once through the ByRef ShopInfo event and then cached
    ''' for later requests.
    ''' </summary>
    Private Function GetShopInfo() As AIOICOM_REF.ShopInfo
        If _shopinfo Is Nothing Then
            _shopinfo = New AIOICOM_REF.ShopInfo
            RaiseEvent ShopInfo(_shopinfo)
        End If
        Return _shopinfo
    End Function
    Private Sub HUBViewController_CloseIntegrationCatalogClick() Handles HUBViewController.CloseIntegrationCatalogClick
    End Sub

    Private Sub HUBViewController_ExportLabourToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Handles HUBViewController.ExportLabourToRepairOrder
        RaiseEvent ExportLabourToRepairOrder(items)
    End Sub

    Private Sub HUBViewController_ExportPartsToInventory(ByVal items As AIOICOM_REF.ExportItems) Handles HUBViewController.ExportPartsToInventory
        RaiseEvent ExportPartsToInventory(items)
    End Sub

    Private Sub HUBViewController_ExportPartsToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Handles HUBViewController.ExportPartsToRepairOrder
        RaiseEvent ExportPartsToRepairOrder(items)
    End Sub

    Private Sub HUBViewController_PlaceOrderRequest(ByVal OrderRequest As AIOnlineOrdering.Messages.PlaceOrderRequest, ByRef OrderResponse As AIOnlineOrdering.Messages.PlaceOrderResponse) Handles HUBViewController.PlaceOrderRequest
        'Get the Vehicle info
        With OrderRequest
            ' The viewer's order request is completed with the stored vehicle and shop info, and
            ' the delivery method is always set to "Regular".
            .Vehicle = _vehicle
            .ShopInfo = GetShopInfo()
            .DeliveryMethod = "Regular"
        End With
        ' The provider's reply is written to the ByRef argument, which the viewer reads back.
        OrderResponse = AIIntegration.PlaceOrder(OrderRequest)

    End Sub

    Private Sub HUBViewController_PlaceStockCheck(ByVal StockCheckRequest As AIOnlineOrdering.Messages.StockCheckRequest, ByRef StockCheckResponse As AIOnlineOrdering.Messages.StockCheckResponse) Handles HUBViewController.PlaceStockCheck
        'Get the Vehicle info
        With StockCheckRequest
            ' Stock checks get the same vehicle and shop info as orders, but no delivery method.
            .Vehicle = _vehicle
            .ShopInfo = GetShopInfo()
        End With
        StockCheckResponse = AIIntegration.StockCheck(StockCheckRequest)

    End Sub

    ''' <summary>
    ''' The COM client's answer passes back through the ByRef flag to the viewer.
    ''' </summary>
    Private Sub HUBViewController_ROStatusOn(ByRef bEnableROExport As Boolean) Handles HUBViewController.ROStatusOn
        RaiseEvent ROStatusOn(bEnableROExport)
    End Sub

    ''' <summary>
    ''' A viewer click reopens the catalog with no owner window.
    ''' </summary>
    Private Sub HUBViewController_ShowIntegrationCatalogClick() Handles HUBViewController.ShowIntegrationCatalogClick
        ShowCatalog()
    End Sub

    ''' <summary>
    ''' Validation fills shop info and vehicle but leaves the delivery method as the viewer sent it.
    ''' </summary>
    Private Sub HUBViewController_ValidateOrder(ByVal OrderRequest As AIOnlineOrdering.Messages.PlaceOrderRequest, ByRef ValidateOrderResp As AIOnlineOrdering.Messages.ValidateOrderResponse) Handles HUBViewController.ValidateOrder
        With OrderRequest
            .ShopInfo = GetShopInfo()
            .Vehicle = _vehicle
        End With

        ValidateOrderResp = AIIntegration.ValidateOrder(OrderRequest)

    End Sub
#End Region

#Region "IDisposable Members"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs only on the first explicit Dispose; later calls skip it, since the flag is
        ' set after the first.
        If Not Me.disposedValue Then
            If disposing Then
                ' The hub's viewer is closed and disposed and the provider dropped, as when the hub
                ' closes.
                CloseCatalog()
                AIIntegration = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Nothing is left for a finalizer to do once Dispose has run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
