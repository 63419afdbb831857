Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>Each job once, through Integration as the host calls it, with the SampleSupplier stand-in.</summary>
Public Class JobTests
    Inherits HubTestBase

    <Fact>
    Public Sub GetAvailableIntegrationsListsTheProviderInTheProgramFolder()
        ' Single fails the test unless exactly one integration is found.
        Dim found = New Host().Hub.GetAvailableIntegrations().Single()
        Assert.Equal("SampleSupplier", found.AssemblyName)
        Assert.Equal("SampleSupplier.SampleSupplierFactory", found.AssemblyFactoryName)
        Assert.Equal("Sample Supplier", found.Description)
    End Sub

    <Fact>
    Public Sub CreateLoadsTheChosenIntegrationWithTheSavedSettings()
        Dim host As New Host
        Dim chosen = host.Hub.GetAvailableIntegrations()(0)
        ' Only Value comes from Settings("ACC-5"); the ProviderAssembly is the listed entry
        ' itself, so a listing result is enough for Create to load the provider.
        host.Hub.Create(New AIOICOM_REF.Settings With {.ProviderAssembly = chosen, .Value = Settings("ACC-5").Value}, Car)
        Assert.Equal("ACC-5", AccountShown(host))
    End Sub

    <Fact>
    Public Sub StockCheckAnswersWithTheIntegrationsQuantities()
        Dim host As New Host
        ' Settings(Nothing) leaves Value as Nothing, so the integration starts with no saved
        ' account.
        host.Hub.Create(Settings(Nothing), Car)
        Dim request As New AIOICOM_REF.PlaceStockCheckRequest
        request.Lines.Add(New AIOICOM_REF.OrderLine With {.PartNumber = "BD-200", .Quantity = 1})
        ' An unknown part number is not dropped; it comes back as a line of its own.
        request.Lines.Add(New AIOICOM_REF.OrderLine With {.PartNumber = "NO-SUCH", .Quantity = 1})
        Dim lines = host.Hub.StockCheck(request).Lines
        Assert.Equal({"BD-200", "NO-SUCH"}, lines.Select(Function(l) l.PartNumber))
        ' Answers keep request order: 4 available for BD-200 and 0 for NO-SUCH.
        Assert.Equal({4D, 0D}, lines.Select(Function(l) l.QuantityAvailable))
    End Sub

    <Fact>
    Public Sub PlaceOrderOpensTheHubWhoseButtonsReachTheIntegration()
        Dim host As New Host
        ' No vehicle is given here, yet the placed order still names one, taken from the request
        ' that Order builds with Car.
        host.Hub.Create(Settings(Nothing), Nothing)
        host.Hub.PlaceOrder(Order(Nothing))
        Dim hub = OpenHub()
        ' PlaceOrder returns while the hub stays open, which is why OpenHub can find the window
        ' afterwards.
        Assert.Equal(HUBCatalogViewer.HUBView.eViewMod.OrderPartsMod, hub.Mode)
        Assert.Equal("Integration (SampleSupplier)", hub.Text)
        Assert.Equal(2, hub.grdLines.Rows.Count)

        Click(hub.btnStockCheck)
        ' Available reads 12 and 30, each at least the 2 and 1 asked, which gives the "2 of 2"
        ' status below.
        Assert.Equal({12D, 30D}, hub.grdLines.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDec(r.Cells("Available").Value)))
        Assert.Equal("Stock check: 2 of 2 line(s) available in the quantity asked.", hub.lblStatus.Text)
        Click(hub.btnValidate)
        Assert.StartsWith("Order is valid.", hub.lblStatus.Text)
        Click(hub.btnPlaceOrder)
        ' "Test Garage" comes from Host's ShopInfo handler, because Order(Nothing) carries no shop
        ' of its own.
        Assert.Equal("Order number: SO-1001. Order SO-1001 placed: 2 line(s) for Test Garage, 2019 Mazda 3, Regular delivery", hub.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub ShowCatalogExportsReachTheHubAndTheHubsExportsReachTheHost()
        Dim host As New Host
        host.Hub.Create(Settings(Nothing), Car)
        Using owner As New Form
            ' The owner window's handle is passed as a Long. The owner stays open for the whole
            ' test inside the Using block.
            host.Hub.ShowCatalog(CLng(owner.Handle))
            Dim hub = OpenHub()
            Assert.Equal(HUBCatalogViewer.HUBView.eViewMod.CatalogExplorerMod, hub.Mode)
            Dim catalog = OpenForm("SampleSupplierCatalog")
            Assert.Equal("Sample Supplier Integration (SampleSupplier)", catalog.Text)
            Assert.Equal(New Size(1000, 800), catalog.Size)
            Dim rows = Find(Of DataGridView)(catalog, "grdParts").Rows.Cast(Of DataGridViewRow)
            ' Only rows given a Quantity are exported; the later part-number check shows the
            ' untouched rows stay behind.
            rows.First(Function(r) CStr(r.Cells(0).Value) = "BP-100").Cells("Quantity").Value = "2"
            rows.First(Function(r) CStr(r.Cells(0).Value) = "LAB-BRK").Cells("Quantity").Value = "1"
            Click(Find(Of Button)(catalog, "btnExport"))

            ' Exported rows arrive in the hub grid in catalog order.
            Assert.Equal({"BP-100", "LAB-BRK"}, hub.grdLines.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("PartNumber").Value)))
            Click(hub.btnExportPartsToRO)
            Click(hub.btnExportLabourToRO)
            Click(hub.btnExportPartsToInventory)
            ' Single shows each export button sent exactly one item: the parts button only BP-100,
            ' the labour button only LAB-BRK.
            Dim part = host.Exports("PartsToRO").Single()
            ' Quantity 2 is what was typed in the catalog. InventoryID 501 was filled in by Host's
            ' GetInventoryItem handler for BP-100.
            Assert.Equal({"BP-100", 2D, 501}, {part.PartNumber, part.Quantity, part.InventoryID})
            Dim labour = host.Exports("LabourToRO").Single()
            ' The labour line has Hours 1.5 although its typed quantity was 1. InventoryID stays 0
            ' because the handler fills only BP-100.
            Assert.Equal({"LAB-BRK", 1.5D, 0}, {labour.PartNumber, labour.Hours, labour.InventoryID})
            Assert.Equal("BP-100", host.Exports("PartsToInventory").Single().PartNumber)
        End Using
    End Sub

    <Fact>
    Public Sub ShowSettingsSavedChangeReachesTheHostAndALaterCreateTakesItBack()
        Dim host As New Host
        host.Hub.Create(Settings(Nothing), Car)
        ' ShowSettings is modal, so the dialog is driven from WithModal's timer while the call
        ' blocks.
        WithModal(Sub() host.Hub.ShowSettings(), Sub(dialog)
                                                     Find(Of TextBox)(dialog, "txtAccount").Text = "ACC-9"
                                                     Find(Of Button)(dialog, "btnSave").PerformClick()
                                                 End Sub)
        ' SettingsChanged carried the saved XML, and its Setting element holds the typed account.
        Assert.Equal("ACC-9", XElement.Parse(host.SettingsText).Element("Setting").Value)

        Dim later As New Host
        ' A fresh Host given only that saved text shows the same account, so the text round-trips
        ' through Create.
        later.Hub.Create(New AIOICOM_REF.Settings With {.ProviderAssembly = Settings(Nothing).ProviderAssembly, .Value = host.SettingsText}, Car)
        Assert.Equal("ACC-9", AccountShown(later))
    End Sub

    <Fact>
    Public Sub CloseCatalogClosesTheHubAndTheUsersCloseDropsHubAndIntegration()
        Dim host As New Host
        host.Hub.Create(Settings(Nothing), Car)
        host.Hub.ShowCatalog()
        OpenHub()
        host.Hub.CloseCatalog()
        ' DoEvents lets the close be processed before OpenForms is checked.
        Application.DoEvents()
        Assert.Empty(Application.OpenForms.OfType(Of HUBCatalogViewer.HUBView))
        ' A second CloseCatalog with no hub open must not throw.
        host.Hub.CloseCatalog()

        host.Hub.ShowCatalog()
        ' The user's own close also drops the integration, so the following StockCheck meets
        ' Nothing and throws NullReferenceException.
        OpenHub().Close()
        Assert.Throws(Of NullReferenceException)(Sub() host.Hub.StockCheck(New AIOICOM_REF.PlaceStockCheckRequest))
    End Sub
End Class
