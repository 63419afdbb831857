Imports AIOnlineOrdering.Messages

''' <summary>Maps a provider's exported cart to the host's export lines, with the host's inventory data.</summary>
Public Class DataMapping

    ''' <summary>ByRef: the host fills in its own inventory data for the part.</summary>
    Public Event GetInventory(ByRef InventoryItem As AIOICOM_REF.InventoryItem)

    Public Function exportToCOM(ByVal cart As List(Of Part)) As AIOICOM_REF.ExportItems
        Dim items As New AIOICOM_REF.ExportItems
        For Each line As Part In cart
            Dim inventory As New AIOICOM_REF.InventoryItem With {.PartNumber = line.PartNumber, .Description = line.Description}
            RaiseEvent GetInventory(inventory)
            items.Add(New AIOICOM_REF.ExportItem With {.PartNumber = line.PartNumber, .Description = line.Description,
                      .Quantity = line.Quantity, .Price = line.Price, .IsLabour = line.IsLabour, .Hours = line.Hours,
                      .InventoryID = inventory.InventoryID})
        Next
        Return items
    End Function

End Class
