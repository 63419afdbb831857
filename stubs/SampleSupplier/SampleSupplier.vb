' Stand-in for a supplier's online-ordering integration: a provider assembly that AIOnlineOrdering
' loads, which would talk to the supplier's servers. This one works from parts.csv beside it
' (part number, description, price, stock; labour lines carry hours and no stock) and records the
' orders it takes in orders.csv beside it; the stock it answers is the file's less what was ordered.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports AIOnlineOrdering
Imports AIOnlineOrdering.Messages

Public Class SampleSupplierFactory
    Implements IIntegrationFactory

    Public ReadOnly Property Description As String Implements IIntegrationFactory.Description
        Get
            Return "Sample Supplier"
        End Get
    End Property

    Public Function CreateIntegration(ByVal request As SettingsRequest) As Integration Implements IIntegrationFactory.CreateIntegration
        Return New SampleSupplierIntegration(request.Settings)
    End Function
End Class

Public Class SampleSupplierIntegration
    Inherits Integration

    Private ReadOnly _settings As IntegrationSettings
    Private _catalog As Form

    Public Sub New(ByVal settings As IntegrationSettings)
        _settings = settings
    End Sub

    ''' <summary>The supplier account number, from the settings this integration was created with.</summary>
    Private ReadOnly Property Account As String
        Get
            Dim value As String = ""
            _settings.TryGetValue("Account", value)
            Return value
        End Get
    End Property

    Private Shared Function FileBeside(ByVal name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(SampleSupplierIntegration).Assembly.Location), name)
    End Function

    ''' <summary>orders.csv: one line per ordered line (number, account, shop, vehicle, delivery, part, quantity).</summary>
    Private Shared Function RecordedOrders() As List(Of String())
        Dim file As String = FileBeside("orders.csv")
        If Not IO.File.Exists(file) Then Return New List(Of String())
        Return IO.File.ReadAllLines(file).Where(Function(l) l <> "").Select(Function(l) l.Split(","c)).ToList()
    End Function

    ''' <summary>The parts file's lines; a part's Quantity is its stock less what the recorded orders took.</summary>
    Private Shared Function LoadParts() As List(Of Part)
        Dim orders = RecordedOrders()
        Dim parts As New List(Of Part)
        For Each line As String In IO.File.ReadAllLines(FileBeside("parts.csv")).Skip(1).Where(Function(l) l <> "")
            Dim f As String() = line.Split(","c)
            Dim p As New Part With {.PartNumber = f(0), .Description = f(1), .Price = Decimal.Parse(f(2), CultureInfo.InvariantCulture), .IsLabour = f(4) <> ""}
            If p.IsLabour Then
                p.Hours = Decimal.Parse(f(4), CultureInfo.InvariantCulture)
            Else
                p.Quantity = Decimal.Parse(f(3), CultureInfo.InvariantCulture) -
                    orders.Where(Function(o) o(5) = p.PartNumber).Sum(Function(o) Decimal.Parse(o(6), CultureInfo.InvariantCulture))
            End If
            parts.Add(p)
        Next
        Return parts
    End Function

    Public Overrides Function StockCheck(ByVal request As StockCheckRequest) As StockCheckResponse
        Dim parts = LoadParts()
        Dim response As New StockCheckResponse
        For Each line As Part In request.Lines
            Dim p As Part = parts.Find(Function(x) x.PartNumber = line.PartNumber)
            response.Lines.Add(New StockLine With {.PartNumber = line.PartNumber, .QuantityAvailable = If(p Is Nothing, 0, p.Quantity)})
        Next
        Return response
    End Function

    ''' <summary>What stops an order: no lines, unknown parts, part quantities over stock.</summary>
    Private Shared Function Problems(ByVal request As PlaceOrderRequest) As List(Of String)
        Dim parts = LoadParts()
        Dim found As New List(Of String)
        If request.Lines.Count = 0 Then found.Add("the order has no lines")
        For Each line As Part In request.Lines
            Dim p As Part = parts.Find(Function(x) x.PartNumber = line.PartNumber)
            If p Is Nothing Then
                found.Add("unknown part " & line.PartNumber)
            ElseIf Not p.IsLabour AndAlso line.Quantity > p.Quantity Then
                found.Add(String.Format("{0}: {1} ordered, {2} in stock", line.PartNumber, line.Quantity, p.Quantity))
            End If
        Next
        Return found
    End Function

    Public Overrides Function ValidateOrder(ByVal request As PlaceOrderRequest) As ValidateOrderResponse
        Dim found = Problems(request)
        Return New ValidateOrderResponse With {.IsValid = found.Count = 0, .Message = If(found.Count = 0, "Order is valid", String.Join("; ", found))}
    End Function

    Public Overrides Function PlaceOrder(ByVal request As PlaceOrderRequest) As PlaceOrderResponse
        Dim found = Problems(request)
        If found.Count > 0 Then Return New PlaceOrderResponse With {.Message = "Order refused: " & String.Join("; ", found)}
        Dim number As String = "SO-" & (1001 + RecordedOrders().Select(Function(o) o(0)).Distinct().Count())
        Dim shop As String = If(request.ShopInfo Is Nothing, "", request.ShopInfo.Name)
        Dim vehicle As String = If(request.Vehicle Is Nothing, "", String.Join(" ", request.Vehicle.Year, request.Vehicle.Make, request.Vehicle.Model))
        IO.File.AppendAllLines(FileBeside("orders.csv"), request.Lines.Select(Function(l) String.Join(",", number, Account, shop, vehicle,
            request.DeliveryMethod, l.PartNumber, l.Quantity.ToString(CultureInfo.InvariantCulture))))
        Return New PlaceOrderResponse With {.OrderNumber = number, .Message = String.Format("Order {0} placed: {1} line(s) for {2}, {3}, {4} delivery",
            number, request.Lines.Count, shop, vehicle, request.DeliveryMethod)}
    End Function

    ''' <summary>The catalogue: the parts file as a grid; the lines given a quantity are exported with Export.</summary>
    Public Overrides Sub ShowCatalog(ByVal request As ShowCatalogRequest)
        If _catalog IsNot Nothing AndAlso Not _catalog.IsDisposed Then
            _catalog.Activate()
            Return
        End If
        Dim parts = LoadParts()
        Dim grid As New DataGridView With {.Name = "grdParts", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        For Each c As String In {"Part number", "Description", "Price", "Stock", "Hours", "Quantity"}
            grid.Columns(grid.Columns.Add(c.Replace(" ", ""), c)).ReadOnly = c <> "Quantity"
        Next
        For Each p As Part In parts
            grid.Rows.Add(p.PartNumber, p.Description, p.Price, If(p.IsLabour, "", CStr(p.Quantity)), If(p.IsLabour, CStr(p.Hours), ""), "")
        Next
        Dim v = request.Vehicle
        Dim label As New Label With {.Name = "lblVehicle", .Dock = DockStyle.Top, .Height = 24,
            .Text = String.Format("Vehicle: {0}    Account: {1}", If(v Is Nothing, "none", String.Join(" ", v.Year, v.Make, v.Model, v.VIN)), Account)}
        Dim export As New Button With {.Name = "btnExport", .Text = "Export", .Dock = DockStyle.Bottom, .Height = 32}
        AddHandler export.Click, Sub() OnExport(Chosen(grid, parts))
        _catalog = New Form With {.Name = "SampleSupplierCatalog", .Text = request.CatalogCaption}
        If Not request.CatalogSize.IsEmpty Then _catalog.Size = request.CatalogSize
        _catalog.Controls.AddRange(New Control() {grid, label, export})
        _catalog.Show()
    End Sub

    Private Shared Function Chosen(ByVal grid As DataGridView, ByVal parts As List(Of Part)) As List(Of Part)
        Dim cart As New List(Of Part)
        For Each row As DataGridViewRow In grid.Rows
            Dim quantity As Decimal
            If Decimal.TryParse(CStr(row.Cells("Quantity").Value), NumberStyles.Number, CultureInfo.InvariantCulture, quantity) AndAlso quantity > 0 Then
                Dim p As Part = parts(row.Index)
                cart.Add(New Part With {.PartNumber = p.PartNumber, .Description = p.Description, .Price = p.Price, .Quantity = quantity, .IsLabour = p.IsLabour, .Hours = p.Hours})
            End If
        Next
        Return cart
    End Function

    ''' <summary>The account number dialog; Save hands the changed settings to the host.</summary>
    Public Overrides Sub ShowSettings()
        Dim box As New TextBox With {.Name = "txtAccount", .Text = Account, .Location = New Point(130, 12), .Width = 170}
        Dim save As New Button With {.Name = "btnSave", .Text = "Save", .DialogResult = DialogResult.OK, .Location = New Point(144, 56)}
        Dim cancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(225, 56)}
        Using dialog As New Form With {.Name = "SampleSupplierSettings", .Text = "Sample Supplier settings", .ClientSize = New Size(314, 96),
                                       .FormBorderStyle = FormBorderStyle.FixedDialog, .AcceptButton = save, .CancelButton = cancel}
            dialog.Controls.AddRange(New Control() {New Label With {.Text = "Account number", .Location = New Point(12, 15), .AutoSize = True}, box, save, cancel})
            If dialog.ShowDialog() = DialogResult.OK Then
                _settings("Account") = box.Text
                OnSettingsChanged(_settings)
            End If
        End Using
    End Sub
End Class
