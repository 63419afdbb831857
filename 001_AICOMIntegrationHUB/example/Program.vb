' The host's part: creates Integration as a COM client does, answers its questions from its own
' small data, prints every event it raises and makes the calls named on the command line, in order.
' Words that act as the user would (click:, pick:, type:, close, show) work on the open windows,
' so each job can also be run where nobody can click, as under Xvfb.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

Module Program

    ''' <summary>
    ''' WithEvents lets the Handles clauses in the events region bind to the object that Main
    ''' creates.
    ''' </summary>
    Private WithEvents hub As AICOMIntegrationHUB.Integration
    ' The host's own window; its handle, as a number, is the owner handed to PlaceOrder and ShowCatalog.
    Private ReadOnly hostWindow As New Form With {.Text = "Host example", .ShowInTaskbar = False}
    ' The SettingsChanged text, kept for the next Create (in this run or a later one).
    Private ReadOnly settingsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HostExample.settings.xml")
    Private ReadOnly vehicle As New AIOICOM_REF.Vehicle With {.Year = "2015", .Make = "Ford", .Model = "Focus", .VIN = "WF05XXGCC5FU12345"}
    ''' <summary>
    ''' Part number to inventory id, used to answer GetInventoryItem; the ids are only this
    ''' example's own data.
    ''' </summary>
    Private ReadOnly inventory As New Dictionary(Of String, Integer) From {{"BP-100", 501}, {"OF-300", 502}, {"SP-400", 503}}
    Private words As Queue(Of String)

    <STAThread>
    Sub Main(ByVal args As String())
        ' With no words it prints usage and returns before any COM object is created.
        If args.Length = 0 Then
            Console.WriteLine("usage: HostExample.exe WORD...")
            Console.WriteLine("  calls: list create stock order catalog settings closecatalog")
            Console.WriteLine("  as the user: click:BUTTON-TEXT pick:PART=QUANTITY type:TEXT close (the hub) show (the open windows)")
            Return
        End If
        words = New Queue(Of String)(args)
        ' Created by ProgID through COM, so the hub must be registered for COM on the machine.
        hub = CreateObject("AICOMIntegrationHUB.Integration")
        Console.WriteLine("CreateObject: " & hub.GetType().FullName)
        ' The first timer is started before Application.Run, so every word runs inside the message
        ' loop; Run with no form goes on until ExitThread.
        NextWord()
        Application.Run()
    End Sub

    ''' <summary>
    ''' Runs the next word from a timer started before the word runs, so the words after a call that
    ''' opens a dialog run while it is open. With no words left, it waits while the hub or a dialog is open.
    ''' </summary>
    Private Sub NextWord()
        ' Each timer is disposed on its first tick, so each tick runs exactly one word or one
        ' check.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   timer.Dispose()
                                   If words.Count > 0 Then
                                       Dim word As String = words.Dequeue()
                                       ' The next timer starts before Run, so if the word opens a
                                       ' modal dialog, the words after it still run inside that
                                       ' dialog's loop and can click or type in it.
                                       NextWord()
                                       Try
                                           Run(word)
                                       Catch ex As Exception
                                           ' A failing word is reported and the rest still run,
                                           ' since the next timer already started.
                                           Console.WriteLine("  failed: " & ex.Message)
                                       End Try
                                   ElseIf Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal OrElse TypeOf f Is HUBCatalogViewer.HUBView) Then
                                       NextWord()
                                   Else
                                       Application.ExitThread()
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Private Function OrderLines() As AIOICOM_REF.OrderLine()
        ' Three lines, for example BP-100 x2 at 45.50, reused by the stock and order words.
        Return {New AIOICOM_REF.OrderLine With {.PartNumber = "BP-100", .Description = "Front brake pads", .Quantity = 2, .Price = 45.5D},
                New AIOICOM_REF.OrderLine With {.PartNumber = "OF-300", .Description = "Oil filter", .Quantity = 1, .Price = 7.25D},
                New AIOICOM_REF.OrderLine With {.PartNumber = "SP-400", .Description = "Spark plug", .Quantity = 4, .Price = 6.8D}}
    End Function

    Private Sub Run(ByVal word As String)
        Console.WriteLine("> " & word)
        ' Splits at the first colon: "click:Place order" gives verb "click" and arg "Place order";
        ' a word with no colon gets an empty arg.
        Dim verb As String = word.Split(":"c)(0), arg As String = If(word.Contains(":"), word.Substring(verb.Length + 1), "")
        Select Case verb
            Case "list"
                For Each p As AIOICOM_REF.ProviderAssembly In hub.GetAvailableIntegrations()
                    Console.WriteLine("  {0}: {1} (factory {2})", p.AssemblyName, p.Description, p.AssemblyFactoryName)
                Next
            Case "create"
                ' Always takes the first integration listed, and indexing an empty list throws,
                ' which NextWord reports; with no settings file the saved text is Nothing.
                Dim settings As New AIOICOM_REF.Settings With {.ProviderAssembly = hub.GetAvailableIntegrations()(0),
                    .Value = If(File.Exists(settingsFile), File.ReadAllText(settingsFile), Nothing)}
                Console.WriteLine("  {0}, saved settings: {1}", settings.ProviderAssembly.AssemblyName, If(settings.Value, "none"))
                hub.Create(settings, vehicle)
            Case "stock"
                Dim request As New AIOICOM_REF.PlaceStockCheckRequest
                request.Lines.AddRange(OrderLines())
                For Each line As AIOICOM_REF.StockLine In hub.StockCheck(request).Lines
                    Console.WriteLine("  {0}: {1} available", line.PartNumber, line.QuantityAvailable)
                Next
            Case "order"
                ' No shop info of its own: the hub asks the host once through ShopInfo.
                Dim request As New AIOICOM_REF.PlaceOrderRequest With {.Vehicle = vehicle}
                request.Lines.AddRange(OrderLines())
                ' The owner is sent as the host window's handle number.
                hub.PlaceOrder(request, CLng(hostWindow.Handle))
            Case "catalog"
                hub.ShowCatalog(CLng(hostWindow.Handle))
            Case "settings"
                hub.ShowSettings()
            Case "closecatalog"
                hub.CloseCatalog()
            Case "click"
                ' Windows lists the last-opened first, so a dialog's button wins over a hub button
                ' with the same text; "&" is removed so mnemonic text still matches.
                Dim button = Windows().SelectMany(AddressOf Children).OfType(Of Button).FirstOrDefault(Function(b) b.Visible AndAlso b.Enabled AndAlso b.Text.Replace("&", "") = arg)
                If button Is Nothing Then Throw New ArgumentException("no button " & arg)
                button.PerformClick()
            Case "pick"
                Dim part As String = arg.Split("="c)(0)
                ' Takes the first grid that has a Quantity column and matches the part against the
                ' first cell, the part number in the hub grid; First throws if there is no such
                ' row.
                Dim row = Windows().SelectMany(AddressOf Children).OfType(Of DataGridView).Where(Function(g) g.Columns.Contains("Quantity")) _
                    .SelectMany(Function(g) g.Rows.Cast(Of DataGridViewRow)).First(Function(r) CStr(r.Cells(0).Value) = part)
                ' Parsed with the invariant culture, so "pick:BP-100=1.5" sets 1.5 whatever the
                ' machine's locale.
                row.Cells("Quantity").Value = Decimal.Parse(arg.Substring(part.Length + 1), CultureInfo.InvariantCulture)
            Case "type"
                ' Fills the first TextBox of the most recently opened window.
                Windows().SelectMany(AddressOf Children).OfType(Of TextBox).First().Text = arg
            Case "close"
                ' Closing the hub as a user would makes the hub's FormClosed handler run, not
                ' CloseCatalog.
                Windows().OfType(Of HUBCatalogViewer.HUBView).First().Close()
            Case "show"
                For Each w As Form In Windows()
                    Console.WriteLine("  window ""{0}"" {1}x{2}", w.Text, w.Width, w.Height)
                    ' Mono's message box draws its text itself; it is read from the box's field.
                    Dim message = w.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If message IsNot Nothing Then Console.WriteLine("    " & CStr(message.GetValue(w)))
                    For Each c As Control In Children(w).Where(Function(x) x.Visible)
                        If TypeOf c Is Label AndAlso c.Text <> "" Then Console.WriteLine("    " & c.Text)
                        If TypeOf c Is TextBox Then Console.WriteLine("    [" & c.Text & "]")
                        If TypeOf c Is DataGridView Then
                            Dim grid = DirectCast(c, DataGridView)
                            ' Only visible columns are printed, so each mode's hidden columns are
                            ' left out.
                            Dim columns = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(col) col.Visible).ToList()
                            Console.WriteLine("    | " & String.Join(" | ", columns.Select(Function(col) col.HeaderText)))
                            For Each r As DataGridViewRow In grid.Rows
                                Console.WriteLine("    | " & String.Join(" | ", columns.Select(Function(col) r.Cells(col.Index).Value)))
                            Next
                        End If
                    Next
                    Console.WriteLine("    buttons: " & String.Join(", ", Children(w).OfType(Of Button).Where(Function(b) b.Visible AndAlso b.Enabled).Select(Function(b) b.Text)))
                Next
            Case Else
                Console.WriteLine("  unknown word")
        End Select
    End Sub

    ''' <summary>The open windows other than the host's own, the last opened first.</summary>
    Private Function Windows() As IEnumerable(Of Form)
        ' Reverse puts the last-opened first; ToList takes a snapshot so closing a window during a
        ' word does not disturb the list.
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot hostWindow AndAlso f.Visible).Reverse().ToList()
    End Function

    Private Function Children(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth-first over the whole control tree, each control before its own children.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Children(c)))
    End Function

#Region " Events: the host's answers "
    Private Sub hub_ShopInfo(ByRef info As AIOICOM_REF.ShopInfo) Handles hub.ShopInfo
        ' The handler fills in the fields of the ShopInfo object it is passed, and the hub reads
        ' them back.
        info.Name = "Riverside Garage"
        info.Account = "RG-0042"
        info.Telephone = "555-0100"
        Console.WriteLine("event ShopInfo: answered {0}, account {1}", info.Name, info.Account)
    End Sub

    Private Sub hub_ROStatusOn(ByRef enable As Boolean) Handles hub.ROStatusOn
        ' Always True, so the hub keeps its export-parts-to-repair-order button enabled.
        enable = True
        Console.WriteLine("event ROStatusOn: answered True (a repair order is open)")
    End Sub

    Private Sub hub_GetInventoryItem(ByRef item As AIOICOM_REF.InventoryItem) Handles hub.GetInventoryItem
        ' TryGetValue writes back through the ByRef property, so a part not in the table gets
        ' inventory id 0.
        inventory.TryGetValue(item.PartNumber, item.InventoryID)
        Console.WriteLine("event GetInventoryItem {0}: answered inventory id {1}", item.PartNumber, item.InventoryID)
    End Sub

    Private Sub PrintExport(ByVal name As String, ByVal items As AIOICOM_REF.ExportItems)
        Console.WriteLine("event {0}: {1} line(s)", name, items.Count)
        For Each i As AIOICOM_REF.ExportItem In items
            ' A labour line also prints its hours, for example ", 1.5 h".
            Console.WriteLine("  {0} {1} x{2} at {3}{4}, inventory id {5}", i.PartNumber, i.Description, i.Quantity, i.Price,
                              If(i.IsLabour, ", " & i.Hours & " h", ""), i.InventoryID)
        Next
    End Sub

    Private Sub hub_ExportPartsToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Handles hub.ExportPartsToRepairOrder
        PrintExport("ExportPartsToRepairOrder", items)
    End Sub

    Private Sub hub_ExportLabourToRepairOrder(ByVal items As AIOICOM_REF.ExportItems) Handles hub.ExportLabourToRepairOrder
        PrintExport("ExportLabourToRepairOrder", items)
    End Sub

    Private Sub hub_ExportPartsToInventory(ByVal items As AIOICOM_REF.ExportItems) Handles hub.ExportPartsToInventory
        PrintExport("ExportPartsToInventory", items)
    End Sub

    Private Sub hub_SettingsChanged(ByVal text As String) Handles hub.SettingsChanged
        ' Overwrites the saved text; the next create, in this run or a later one, passes it back
        ' to the hub.
        File.WriteAllText(settingsFile, text)
        Console.WriteLine("event SettingsChanged: " & text)
    End Sub
#End Region

End Module
