Imports System.Windows.Forms
Imports HUBCatalogViewer
Imports Xunit

' Windows are shared by the whole process, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The host's side for the tests: it answers Integration's events and keeps what they carried.</summary>
Public Class Host
    ''' <summary>
    ''' WithEvents together with the Handles clauses below wires every Integration event as soon as
    ''' a Host is constructed.
    ''' </summary>
    Friend WithEvents Hub As New AICOMIntegrationHUB.Integration
    ''' <summary>
    ''' Counts ShopInfo events; RuleTests expects one per Host across repeated orders.
    ''' </summary>
    Friend ShopInfoAsked As Integer
    ''' <summary>
    ''' Stays Nothing until the first SettingsChanged; RuleTests checks that it stays Nothing when
    ''' showing settings fails.
    ''' </summary>
    Friend SettingsText As String
    ''' <summary>
    ''' Keyed by export kind. Each event overwrites its key, so a repeated export keeps only its
    ''' last items.
    ''' </summary>
    Friend ReadOnly Exports As New Dictionary(Of String, AIOICOM_REF.ExportItems)

    ''' <summary>
    ''' ByRef: whatever is set here is what Integration reads back after raising ShopInfo.
    ''' </summary>
    Private Sub Hub_ShopInfo(ByRef info As AIOICOM_REF.ShopInfo) Handles Hub.ShopInfo
        ShopInfoAsked += 1
        info.Name = "Test Garage"
        info.Account = "TG-1"
    End Sub

    Private Sub Hub_ROStatusOn(ByRef enable As Boolean) Handles Hub.ROStatusOn
        ' Answers True every time it is raised.
        enable = True
    End Sub

    Private Sub Hub_GetInventoryItem(ByRef item As AIOICOM_REF.InventoryItem) Handles Hub.GetInventoryItem
        ' Only BP-100 gets an id; other items keep their value, 0 in these tests.
        If item.PartNumber = "BP-100" Then item.InventoryID = 501
    End Sub

    Private Sub Hub_ExportPartsToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Handles Hub.ExportPartsToRepairOrder
        Exports("PartsToRO") = items
    End Sub

    Private Sub Hub_ExportLabourToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Handles Hub.ExportLabourToRepairOrder
        Exports("LabourToRO") = items
    End Sub

    Private Sub Hub_ExportPartsToInventory(ByVal items As AIOICOM_REF.ExportItems) Handles Hub.ExportPartsToInventory
        Exports("PartsToInventory") = items
    End Sub

    Private Sub Hub_SettingsChanged(ByVal text As String) Handles Hub.SettingsChanged
        SettingsText = text
    End Sub
End Class

''' <summary>Each test starts with the stand-in's order record cleared and ends with its windows closed.</summary>
Public MustInherit Class HubTestBase
    Implements IDisposable

    ''' <summary>
    ''' Shared by every test through Create and Order, so no test may change it.
    ''' </summary>
    Protected Shared ReadOnly Car As New AIOICOM_REF.Vehicle With {.Year = "2019", .Make = "Mazda", .Model = "3", .VIN = "JM1BP"}

    Protected Sub New()
        ' Clears orders.csv beside the provider assembly before each test; File.Delete does
        ' nothing when the file is missing.
        IO.File.Delete(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SampleSupplier.SampleSupplierFactory).Assembly.Location), "orders.csv"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies first, because closing a form removes it from OpenForms while it is being
        ' enumerated.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
            f.Dispose()
        Next
    End Sub

    ''' <summary>The stand-in's settings, with a saved account number or none.</summary>
    Protected Shared Function Settings(ByVal account As String) As AIOICOM_REF.Settings
        ' An account of Nothing gives a Value of Nothing, not empty XML. Any other account is
        ' joined into the XML as plain text, so it must not contain markup characters.
        Return New AIOICOM_REF.Settings With {
            .ProviderAssembly = New AIOICOM_REF.ProviderAssembly With {.AssemblyName = "SampleSupplier", .AssemblyFactoryName = "SampleSupplier.SampleSupplierFactory", .Description = "Sample Supplier"},
            .Value = If(account Is Nothing, Nothing, "<Settings><Setting Name=""Account"">" & account & "</Setting></Settings>")}
    End Function

    Protected Shared Function OpenForm(ByVal name As String) As Form
        ' DoEvents lets pending window messages run so newly shown forms appear in OpenForms.
        ' Single fails unless exactly one form has the name.
        Application.DoEvents()
        Return Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = name)
    End Function

    Protected Shared Function OpenHub() As HUBView
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of HUBView).Single()
    End Function

    Protected Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' True searches nested containers too. Single fails if the name is missing or repeated.
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    Protected Shared Sub Click(ByVal button As Button)
        Application.DoEvents()
        ' Refuses hidden or disabled buttons, where PerformClick would do nothing and the test
        ' would go on as if clicked.
        Assert.True(button.Visible AndAlso button.Enabled, button.Text & " is not there to click")
        button.PerformClick()
    End Sub

    ''' <summary>
    ''' Makes a call that opens a modal window and handles that window from a timer meanwhile; a
    ''' window still open after 10 seconds is closed, so the test fails instead of hanging.
    ''' </summary>
    Protected Shared Sub WithModal(ByVal makeCall As Action, ByVal handle As Action(Of Form))
        Dim seen As Form = Nothing, failure As Exception = Nothing
        Dim started As DateTime = DateTime.Now
        ' This Windows Forms timer ticks on the test thread's message loop, which the modal
        ' dialog's own loop keeps running while makeCall blocks.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' Each tick looks for a visible modal form; handle runs
                                       ' only for the first one seen.
                                       Dim modal = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                       If modal IsNot Nothing AndAlso seen Is Nothing Then
                                           seen = modal
                                           Try
                                               handle(modal)
                                           Catch ex As Exception
                                               ' The exception is kept and the window closed so
                                               ' that makeCall can return; it is rethrown after the
                                               ' Using block.
                                               failure = ex
                                               modal.Close()
                                           End Try
                                       ElseIf modal IsNot Nothing AndAlso DateTime.Now - started > TimeSpan.FromSeconds(10) Then
                                           ' Ten seconds after the start, any modal window still
                                           ' open is closed, including one the handler left open
                                           ' or a later dialog.
                                           modal.Close()
                                       End If
                                   End Sub
            timer.Start()
            makeCall()
        End Using
        ' Fails when makeCall returned without any modal window appearing.
        Assert.True(seen IsNot Nothing, "no modal window opened")
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>The account number the loaded integration shows in its settings dialog (closed with Cancel).</summary>
    Protected Shared Function AccountShown(ByVal host As Host) As String
        Dim shown As String = Nothing
        WithModal(Sub() host.Hub.ShowSettings(), Sub(dialog)
                                                     shown = Find(Of TextBox)(dialog, "txtAccount").Text
                                                     ' Cancel closes the dialog so that ShowSettings
                                                     ' returns.
                                                     Find(Of Button)(dialog, "btnCancel").PerformClick()
                                                 End Sub)
        Return shown
    End Function

    Protected Shared Function Order(ByVal shop As AIOICOM_REF.ShopInfo) As AIOICOM_REF.PlaceOrderRequest
        ' The vehicle always comes from Car. Passing Nothing for shop makes the hub ask the host.
        Dim request As New AIOICOM_REF.PlaceOrderRequest With {.Vehicle = Car, .ShopInfo = shop}
        ' Two lines, 2 × BP-100 and 1 × OF-300, which the hub tests expect as two grid rows.
        request.Lines.Add(New AIOICOM_REF.OrderLine With {.PartNumber = "BP-100", .Description = "Front brake pads", .Quantity = 2, .Price = 45.5D})
        request.Lines.Add(New AIOICOM_REF.OrderLine With {.PartNumber = "OF-300", .Description = "Oil filter", .Quantity = 1, .Price = 7.25D})
        Return request
    End Function
End Class
