Imports System.Windows.Forms
Imports Xunit

''' <summary>The rules the jobs rest on.</summary>
Public Class RuleTests
    Inherits HubTestBase

    <Fact>
    Public Sub TheIntegrationIsBuiltOnceFromTheFirstSettings()
        Dim host As New Host
        host.Hub.Create(Settings("FIRST"), Car)
        ' This Create is ignored while an integration exists, so "SECOND" never shows.
        host.Hub.Create(Settings("SECOND"), Car)
        Assert.Equal("FIRST", AccountShown(host))
    End Sub

    <Fact>
    Public Sub AfterCloseHUBTheNextCreateBuildsANewIntegration()
        Dim host As New Host
        host.Hub.Create(Settings("FIRST"), Car)
        host.Hub.ShowCatalog()
        ' Closing the hub releases the integration, so the next Create builds from its own
        ' settings.
        OpenHub().Close()
        host.Hub.Create(Settings("SECOND"), Car)
        Assert.Equal("SECOND", AccountShown(host))
    End Sub

    <Fact>
    Public Sub ShopInfoIsAskedOfTheHostOnceAndAnOrdersOwnReplacesIt()
        Dim host As New Host
        host.Hub.Create(Settings(Nothing), Car)
        ' The order carries no ShopInfo, so the hub has to ask the host through the ShopInfo
        ' event.
        host.Hub.PlaceOrder(Order(Nothing))
        Dim hub = OpenHub()
        Click(hub.btnStockCheck)
        Click(hub.btnValidate)
        Click(hub.btnPlaceOrder)
        ' One question to the host across stock check, validate and place order: the answer is
        ' kept and reused.
        Assert.Equal(1, host.ShopInfoAsked)
        Assert.Contains("for Test Garage,", hub.lblStatus.Text)

        ' An order's own ShopInfo replaces the kept one in the status, and the host is not asked
        ' again, so the count stays at 1.
        host.Hub.PlaceOrder(Order(New AIOICOM_REF.ShopInfo With {.Name = "Own Garage"}))
        Click(hub.btnPlaceOrder)
        Assert.Contains("for Own Garage,", hub.lblStatus.Text)
        Assert.Equal(1, host.ShopInfoAsked)
    End Sub

    <Fact>
    Public Sub DataMappingsExportCarriesWhatTheHostFilledIn()
        Dim mapping As New AICOMIntegrationHUB.DataMapping
        ' DataMapping is used on its own, with no Integration; this handler plays the host.
        AddHandler mapping.GetInventory, AddressOf FillInventory
        Dim cart As New List(Of AIOnlineOrdering.Messages.Part) From {
            New AIOnlineOrdering.Messages.Part With {.PartNumber = "BP-100", .Description = "Front brake pads", .Quantity = 3, .Price = 45.5D}}
        ' Single checks that exactly one export item is made for the one cart line.
        Dim item = mapping.exportToCOM(cart).Single()
        Assert.Equal(77, item.InventoryID)
        Assert.Equal({"BP-100", "Front brake pads", 3D, 45.5D}, {item.PartNumber, item.Description, item.Quantity, item.Price})
    End Sub

    Private Sub FillInventory(ByRef item As AIOICOM_REF.InventoryItem)
        ' ByRef lets this change reach the InventoryItem that exportToCOM reads afterwards.
        ' Matching both fields checks that part number and description were set before the event
        ' was raised.
        If item.PartNumber = "BP-100" AndAlso item.Description = "Front brake pads" Then item.InventoryID = 77
    End Sub

    <Fact>
    Public Sub ShowSettingsBeforeCreateShowsItsErrorInAMessageBox()
        Dim host As New Host
        Dim shown As String = Nothing
        WithModal(Sub() host.Hub.ShowSettings(), Sub(box)
                                                     ' If the window's type has no such field, GetField
                                                     ' returns Nothing and GetValue throws inside handle;
                                                     ' WithModal then rethrows that exception.
                                                     shown = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                                     box.Close()
                                                 End Sub)
        ' With no Create there is no integration, so ShowSettings shows the NullReferenceException
        ' message and SettingsChanged never fires.
        Assert.StartsWith("Object reference not set", shown)
        Assert.Null(host.SettingsText)
    End Sub
End Class
