Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The hub window: the integration's description, the lines in a grid, the buttons of the current
''' mode and the last answer. HUBViewController fills it and turns its buttons into events.
''' </summary>
Public Class HUBView
    Inherits Form

    ''' <summary>
    ''' Catalogue mode shows the export and catalogue buttons with the Labour and Hours columns;
    ''' order mode shows stock check, validate and place order with the Available column.
    ''' </summary>
    Public Enum eViewMod
        CatalogExplorerMod
        OrderPartsMod
    End Enum

    ''' <summary>
    ''' With AllowUserToAddRows False the grid holds only rows from AddLine, so Lines never returns
    ''' the blank new-entry row as an extra line.
    ''' </summary>
    Friend grdLines As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False,
                                              .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .BackgroundColor = SystemColors.Window}
    Friend lblDescription As New Label With {.Dock = DockStyle.Top, .Height = 30, .TextAlign = ContentAlignment.MiddleLeft,
                                             .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
    Friend lblStatus As New Label With {.Dock = DockStyle.Bottom, .Height = 30, .TextAlign = ContentAlignment.MiddleLeft}
    Friend btnStockCheck As Button = NewButton("Stock check")
    Friend btnValidate As Button = NewButton("Validate order")
    Friend btnPlaceOrder As Button = NewButton("Place order")
    Friend btnExportPartsToRO As Button = NewButton("Export parts to repair order")
    Friend btnExportLabourToRO As Button = NewButton("Export labour to repair order")
    Friend btnExportPartsToInventory As Button = NewButton("Export parts to inventory")
    Friend btnShowCatalog As Button = NewButton("Show catalogue")
    Friend btnCloseCatalog As Button = NewButton("Close catalogue")

    Private _mode As eViewMod

    Public Sub New()
        AddColumn(New DataGridViewTextBoxColumn, "PartNumber", "Part number")
        AddColumn(New DataGridViewTextBoxColumn, "Description", "Description")
        ' Quantity is the one editable column, the True argument, and typed Decimal so the grid
        ' parses what the user types as a number.
        AddColumn(New DataGridViewTextBoxColumn With {.ValueType = GetType(Decimal)}, "Quantity", "Quantity", True)
        AddColumn(New DataGridViewTextBoxColumn, "Price", "Price")
        AddColumn(New DataGridViewCheckBoxColumn, "IsLabour", "Labour")
        AddColumn(New DataGridViewTextBoxColumn, "Hours", "Hours")
        AddColumn(New DataGridViewTextBoxColumn, "Available", "Available")
        ' Default FillWeight is 100, so Description gets three times the share of the width that
        ' each other fill column gets.
        grdLines.Columns("Description").FillWeight = 300

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .Padding = New Padding(4)}
        buttons.Controls.AddRange({btnStockCheck, btnValidate, btnPlaceOrder, btnExportPartsToRO, btnExportLabourToRO,
                                   btnExportPartsToInventory, btnShowCatalog, btnCloseCatalog})
        ' Docking runs from the last control added, so the grid, added first, fills what is left.
        Controls.AddRange({grdLines, lblDescription, buttons, lblStatus})
        StartPosition = FormStartPosition.CenterScreen
        ' Set last because the Mode setter looks up columns by name and toggles buttons, so both
        ' must already exist.
        Mode = eViewMod.CatalogExplorerMod
    End Sub

    Private Shared Function NewButton(ByVal text As String) As Button
        Return New Button With {.Text = text, .AutoSize = True, .Height = 30}
    End Function

    ''' <summary>
    ''' The name given here is the key every later lookup uses: Mode, Lines, ShowStock, and the
    ''' example host's pick word.
    ''' </summary>
    Private Sub AddColumn(ByVal column As DataGridViewColumn, ByVal name As String, ByVal header As String, Optional ByVal editable As Boolean = False)
        column.Name = name
        column.HeaderText = header
        column.ReadOnly = Not editable
        grdLines.Columns.Add(column)
    End Sub

    ''' <summary>Shows the current mode's buttons and columns only.</summary>
    Public Property Mode As eViewMod
        Get
            Return _mode
        End Get
        Set(ByVal value As eViewMod)
            _mode = value
            ' The two button groups are always set opposite to each other, so exactly one group is
            ' visible.
            Dim order As Boolean = value = eViewMod.OrderPartsMod
            For Each b In {btnStockCheck, btnValidate, btnPlaceOrder}
                b.Visible = order
            Next
            For Each b In {btnExportPartsToRO, btnExportLabourToRO, btnExportPartsToInventory, btnShowCatalog, btnCloseCatalog}
                b.Visible = Not order
            Next
            grdLines.Columns("Available").Visible = order
            grdLines.Columns("IsLabour").Visible = Not order
            grdLines.Columns("Hours").Visible = Not order
        End Set
    End Property

    Friend Sub ClearLines()
        grdLines.Rows.Clear()
        ' Clears the status too, so an earlier answer is not left showing against new lines.
        lblStatus.Text = ""
    End Sub

    Friend Sub AddLine(ByVal item As AIOICOM_REF.ExportItem)
        ' Values go in column order, PartNumber through Hours, with Available left empty until a
        ' stock check.
        Dim i As Integer = grdLines.Rows.Add(item.PartNumber, item.Description, item.Quantity, item.Price, item.IsLabour, item.Hours, Nothing)
        ' InventoryID has no column, so it rides in the row's Tag for Lines to read back.
        grdLines.Rows(i).Tag = item.InventoryID
    End Sub

    ''' <summary>The grid's lines as they stand, with the quantities the user may have edited.</summary>
    Friend Function Lines() As List(Of AIOICOM_REF.ExportItem)
        ' Commits a cell still in edit, so a quantity typed but not yet left is the one read.
        grdLines.EndEdit()
        ' An empty cell converts to 0 or False through CDec, CBool and CInt of Nothing, and an
        ' empty Tag gives InventoryID 0.
        Return grdLines.Rows.Cast(Of DataGridViewRow).Select(Function(r) New AIOICOM_REF.ExportItem With {
            .PartNumber = r.Cells("PartNumber").Value, .Description = r.Cells("Description").Value,
            .Quantity = CDec(r.Cells("Quantity").Value), .Price = CDec(r.Cells("Price").Value),
            .IsLabour = CBool(r.Cells("IsLabour").Value), .Hours = CDec(r.Cells("Hours").Value), .InventoryID = CInt(r.Tag)}).ToList()
    End Function

    ''' <summary>Puts each line's available quantity in the grid and returns how many lines have enough.</summary>
    Friend Function ShowStock(ByVal stock As List(Of AIOnlineOrdering.Messages.StockLine)) As Integer
        Dim enough As Integer = 0
        For Each r As DataGridViewRow In grdLines.Rows
            ' The first stock line with the same part number wins; a part missing from the answer
            ' leaves s Nothing.
            Dim s = stock.FirstOrDefault(Function(l) l.PartNumber = CStr(r.Cells("PartNumber").Value))
            ' CObj gives the If a common type of Object; without it Nothing would turn into 0D and
            ' a missing part would show 0 instead of blank.
            r.Cells("Available").Value = If(s Is Nothing, Nothing, CObj(s.QuantityAvailable))
            ' For example, lines BP-100 x2 and OF-300 x1 against stock 3 and 0 show 3 and 0 and
            ' count 1.
            If s IsNot Nothing AndAlso s.QuantityAvailable >= CDec(r.Cells("Quantity").Value) Then enough += 1
        Next
        Return enough
    End Function
End Class
