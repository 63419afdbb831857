Imports System.Drawing
Imports System.Windows.Forms
Imports AIOnlineOrdering.Messages

''' <summary>
''' Drives the hub window for Integration: shows it modeless in either mode, fills its grid, and
''' turns its buttons into the events Integration handles.
''' </summary>
Public Class HUBViewController
    Implements IHUBViewController

    ''' <summary>
    ''' The events with a ByRef argument are the channel for answers: the handler writes into the
    ''' argument and this class reads it after RaiseEvent returns.
    ''' </summary>
    Public Event CloseHUB() Implements IHUBViewController.CloseHUB
    Public Event ShowIntegrationCatalogClick() Implements IHUBViewController.ShowIntegrationCatalogClick
    Public Event CloseIntegrationCatalogClick() Implements IHUBViewController.CloseIntegrationCatalogClick
    Public Event ROStatusOn(ByRef bEnableROExport As Boolean) Implements IHUBViewController.ROStatusOn
    Public Event ExportPartsToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Implements IHUBViewController.ExportPartsToRepairOrder
    Public Event ExportLabourToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Implements IHUBViewController.ExportLabourToRepairOrder
    Public Event ExportPartsToInventory(ByVal items As AIOICOM_REF.ExportItems) Implements IHUBViewController.ExportPartsToInventory
    Public Event PlaceStockCheck(ByVal StockCheckRequest As StockCheckRequest, ByRef StockCheckResponse As StockCheckResponse) Implements IHUBViewController.PlaceStockCheck
    Public Event ValidateOrder(ByVal OrderRequest As PlaceOrderRequest, ByRef ValidateOrderResp As ValidateOrderResponse) Implements IHUBViewController.ValidateOrder
    Public Event PlaceOrderRequest(ByVal OrderRequest As PlaceOrderRequest, ByRef OrderResponse As PlaceOrderResponse) Implements IHUBViewController.PlaceOrderRequest

    ''' <summary>
    ''' WithEvents ties View_FormClosed to whatever form View holds, so setting View to Nothing also
    ''' stops that handler.
    ''' </summary>
    Friend WithEvents View As HUBView
    ' Set while CloseCatalog closes the window, so that close raises no CloseHUB.
    Private closingByCode As Boolean

    Public Sub ShowHUB(ByVal caption As String, ByVal description As String, ByVal mode As HUBView.eViewMod, ByVal size As Size, ByVal owner As Object) Implements IHUBViewController.ShowHUB
        ' A new window, and one set of button handlers, is built only when there is none or the
        ' old one was disposed, so reusing a window never doubles the handlers.
        If View Is Nothing OrElse View.IsDisposed Then
            View = New HUBView()
            AddHandler View.btnStockCheck.Click, AddressOf StockCheck_Click
            AddHandler View.btnValidate.Click, AddressOf Validate_Click
            AddHandler View.btnPlaceOrder.Click, AddressOf PlaceOrder_Click
            ' The export lambdas call ExportLines inside RunOrShowFailure, so a failure there or
            ' in the host's handler ends up in the status line.
            AddHandler View.btnExportPartsToRO.Click, Sub() RunOrShowFailure("Export", Sub() RaiseEvent ExportPartsToRepairOrder(ExportLines(False, "repair order")))
            AddHandler View.btnExportLabourToRO.Click, Sub() RunOrShowFailure("Export", Sub() RaiseEvent ExportLabourToRepairOrder(ExportLines(True, "repair order")))
            AddHandler View.btnExportPartsToInventory.Click, Sub() RunOrShowFailure("Export", Sub() RaiseEvent ExportPartsToInventory(ExportLines(False, "inventory")))
            AddHandler View.btnShowCatalog.Click, Sub() RunOrShowFailure("Show catalogue", Sub() RaiseEvent ShowIntegrationCatalogClick())
            AddHandler View.btnCloseCatalog.Click, Sub() RunOrShowFailure("Close catalogue", Sub() RaiseEvent CloseIntegrationCatalogClick())
        ElseIf View.Mode <> mode Then
            ' Order lines and exported lines do not mix: a change of mode starts an empty grid.
            View.ClearLines()
        End If
        View.Text = caption
        View.lblDescription.Text = description
        View.Mode = mode
        ' Caption, description, mode and size are applied on every call, whether the window is new
        ' or reused.
        View.Size = size
        If View.Visible Then
            View.Activate()
        Else
            ' Nothing opens the window unowned.
            View.Show(TryCast(owner, IWin32Window))
        End If
        ' The repair-order question is asked only in catalogue mode, the only mode whose export
        ' buttons are visible.
        If mode = HUBView.eViewMod.CatalogExplorerMod Then UpdateROStatus()
    End Sub

    ''' <summary>
    ''' Needs the window from an earlier ShowHUB; it replaces the grid's lines, and OrderLine has no
    ''' labour, hours or inventory id, so those stay False or 0.
    ''' </summary>
    Public Sub PlaceOrder(ByVal request As AIOICOM_REF.PlaceOrderRequest) Implements IHUBViewController.PlaceOrder
        View.ClearLines()
        For Each line As AIOICOM_REF.OrderLine In request.Lines
            View.AddLine(New AIOICOM_REF.ExportItem With {.PartNumber = line.PartNumber, .Description = line.Description, .Quantity = line.Quantity, .Price = line.Price})
        Next
    End Sub

    ''' <summary>
    ''' Appends rather than clears, so successive exports build up in the grid; the repair-order
    ''' state is asked again after each.
    ''' </summary>
    Public Sub ExportFromIntegration(ByVal items As AIOICOM_REF.ExportItems) Implements IHUBViewController.ExportFromIntegration
        For Each item As AIOICOM_REF.ExportItem In items
            View.AddLine(item)
        Next
        UpdateROStatus()
    End Sub

    Public Sub CloseCatalog() Implements IHUBViewController.CloseCatalog
        If View Is Nothing Then Return
        ' The flag makes View_FormClosed return early, so closing from code raises no CloseHUB;
        ' Close on a modeless form disposes it, and the next ShowHUB builds a new one.
        closingByCode = True
        Try
            View.Close()
        Finally
            closingByCode = False
        End Try
    End Sub

    Public Sub DisposeHUBController() Implements IHUBViewController.DisposeHUBController
        ' Dropped before it is disposed, so disposing raises nothing here.
        Dim v As HUBView = View
        View = Nothing
        If v IsNot Nothing Then v.Dispose()
    End Sub

    ''' <summary>
    ''' Only a close not started by CloseCatalog gets here: the window is dropped, so the next
    ''' ShowHUB creates one, and then the host is told.
    ''' </summary>
    Private Sub View_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles View.FormClosed
        If closingByCode Then Return
        View = Nothing
        RaiseEvent CloseHUB()
    End Sub

    ''' <summary>The host answers whether a repair order is open to take exported parts.</summary>
    Private Sub UpdateROStatus()
        ' Starts False, so with no handler attached the parts-to-repair-order button is disabled;
        ' the labour export button is never changed here.
        Dim enable As Boolean = False
        RaiseEvent ROStatusOn(enable)
        View.btnExportPartsToRO.Enabled = enable
    End Sub

    ''' <summary>Runs a button's work; a failure is shown in the status line, not thrown into the host's message loop.</summary>
    Private Sub RunOrShowFailure(ByVal what As String, ByVal work As Action)
        Try
            work()
        Catch ex As Exception
            ' Any exception, including one from a host handler, is caught; if the window is
            ' already gone the message is dropped.
            If View IsNot Nothing Then View.lblStatus.Text = what & " failed: " & ex.Message
        End Try
    End Sub

    Private Function Parts() As List(Of Part)
        ' Converts grid lines to Part for the order events, leaving out InventoryID.
        Return View.Lines().Select(Function(l) New Part With {.PartNumber = l.PartNumber, .Description = l.Description, .Quantity = l.Quantity,
                                                              .Price = l.Price, .IsLabour = l.IsLabour, .Hours = l.Hours}).ToList()
    End Function

    Private Function ExportLines(ByVal labour As Boolean, ByVal target As String) As AIOICOM_REF.ExportItems
        Dim items As New AIOICOM_REF.ExportItems
        ' Keeps only lines whose IsLabour matches, for example three lines with one labour line
        ' export two part lines or one labour line.
        For Each item In View.Lines().Where(Function(l) l.IsLabour = labour)
            items.Add(item)
        Next
        ' Written before the event is raised, so a failing handler's message from RunOrShowFailure
        ' replaces it.
        View.lblStatus.Text = String.Format("{0} {1} line(s) exported to {2}.", items.Count, If(labour, "labour", "part"), target)
        Return items
    End Function

    Private Sub StockCheck_Click(ByVal sender As Object, ByVal e As EventArgs)
        RunOrShowFailure("Stock check", Sub()
                                            ' The request carries only the grid's lines; Vehicle
                                            ' and ShopInfo stay Nothing.
                                            Dim request As New StockCheckRequest With {.Lines = Parts()}
                                            Dim response As StockCheckResponse = Nothing
                                            RaiseEvent PlaceStockCheck(request, response)
                                            ' A response left Nothing, as when no handler answers,
                                            ' leaves the grid and status untouched.
                                            If response Is Nothing Then Return
                                            Dim enough As Integer = View.ShowStock(response.Lines)
                                            ' For example, 2 of 3 lines covered reads "Stock
                                            ' check: 2 of 3 line(s) available in the quantity
                                            ' asked."
                                            View.lblStatus.Text = String.Format("Stock check: {0} of {1} line(s) available in the quantity asked.", enough, request.Lines.Count)
                                        End Sub)
    End Sub

    Private Sub Validate_Click(ByVal sender As Object, ByVal e As EventArgs)
        RunOrShowFailure("Validation", Sub()
                                           Dim response As ValidateOrderResponse = Nothing
                                           ' Validation sends only the current lines, with the
                                           ' quantities the user edited.
                                           RaiseEvent ValidateOrder(New PlaceOrderRequest With {.Lines = Parts()}, response)
                                           If response Is Nothing Then Return
                                           View.lblStatus.Text = If(response.IsValid, "Order is valid. ", "Order is not valid. ") & response.Message
                                       End Sub)
    End Sub

    Private Sub PlaceOrder_Click(ByVal sender As Object, ByVal e As EventArgs)
        RunOrShowFailure("Order", Sub()
                                      Dim response As PlaceOrderResponse = Nothing
                                      RaiseEvent PlaceOrderRequest(New PlaceOrderRequest With {.Lines = Parts()}, response)
                                      If response Is Nothing Then Return
                                      ' For example, OrderNumber "A1" and Message "Thanks" read
                                      ' "Order number: A1. Thanks".
                                      View.lblStatus.Text = String.Format("Order number: {0}. {1}", response.OrderNumber, response.Message)
                                  End Sub)
    End Sub
End Class
