' Uploads part-level vendor transactions of four kinds: repair-order sales, inventory purchases,
' sales core credits and parts returns. Each subclass supplies only a query returning the same 15
' columns in the same order, with a TransactionType constant equal to its flag type (0, 1, 9 or
' 10). The shared Send reads the columns by position, skipping SupplierName and VendorTel, and
' sends the list in one SendVendorTrans call. Unlike the other uploaders, this Send does not skip
' keys already in _id and has no Try block.
Imports System.Data
Imports System.Text
Imports AIUploadClLib.Renranor.DallanorNET

Friend MustInherit Class clsSendableVendorTrans
  Inherits clsSendableBase
  ''' <summary>
  ''' This is redeclared as MustOverride so that each concrete kind must provide its own query.
  ''' </summary>
  Public MustOverride Overrides Function ReaderSQL() As String

  ''' <summary>
  ''' Expected columns: 0 TransDate, 1 TransactionType, 2 TransactionID, 3 PartNumber, 4 InvID, 5
  ''' SupplierName, 6 SupID, 7 to 10 cost, core cost, quantity and selling price, 11 PartDesc, 12
  ''' VendorTel, 13 TStamp and 14 Mechuserid.
  ''' </summary>
  Public Overrides Function Send(ByVal SenderObj As AIUploadSVC.AIUploadClient, ByVal oReader As IDataReader, ByVal ClientID As Long) As Boolean
    Dim i As Integer
    Dim parts As New List(Of AIUploadSVC.VendorTrans)
    i = 0
    While oReader.Read()
      Dim p As New AIUploadSVC.VendorTrans
      With p
        .TransactionDate = Util.AsSQLDate(Util.Nx(Of DateTime)(oReader, 0)).ToString("MM/dd/yyyy")
        .TransactionType = Util.Nx(Of Integer)(oReader, 1)
        .TransactionID = Util.Nx(Of Integer)(oReader, 2)
        .PartNumber = Util.Nx(oReader, 3)
        .InventoryID = Util.Nx(Of Integer)(oReader, 4)
        .SupplierID = Util.Nx(Of Integer)(oReader, 6)
        ' The money and quantity columns arrive as two-decimal text from the query's format calls
        ' and are converted back here with CDec.
        .Cost = CDec(Util.Nx(oReader, 7))
        .CoreCost = CDec(Util.Nx(oReader, 8))
        .QTY = CDec(Util.Nx(oReader, 9))
        .SellingPrice = CDec(Util.Nx(oReader, 10))
        .PartDescription = Util.Nx(oReader, 11)
        .TimeStamp = Util.Nx(Of Integer)(oReader, 13)
        .MechUserID = Util.Nx(oReader, 14)
      End With
      ' Keys come from column 2. For sales and credits this is roid, so one repair order with
      ' several parts adds the same roid several times.
      ReDim Preserve _id(i)
      _id(i) = oReader.GetInt32(2)
      parts.Add(p)
      i += 1
    End While
    ' Assigning to the function name sets the return value to the service's result for the whole
    ' batch.
    Send = SenderObj.SendVendorTrans(ClientID, parts.ToArray, New AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds))
  End Function

End Class

Friend Class clsSendableVendorTransSales
  Inherits clsSendableVendorTrans

  Public Overrides Function ReaderSQL() As String
    Dim sql As New StringBuilder

    ' WITH TIES ends the batch only after the whole repair order that holds its 500th row.
    sql.Append("SELECT TOP 500 WITH TIES ")
    sql.Append(" w.latestDate as TransDate,")
    sql.Append(" 0 as TransactionType,")
    sql.Append(" w.roid as TransactionID,")
    sql.Append(" i.partnum As PartNumber,")
    sql.Append(" wp.InvInvID as InvID,")
    sql.Append(" s.Company as SupplierName,")
    sql.Append(" CAST(wt.supid AS Integer) as SupID,")
    sql.Append(" format(wt.costea,'0.00') as CostF,")
    sql.Append(" format(wt.coresea,'0.00') as CoreCostF,")
    sql.Append(" format(wt.qty,'0.00') as QTYF,")
    sql.Append(" format(wp.partsea,'0.00') as SellingPriceF,")
    sql.Append(" i.description As PartDesc,")
    sql.Append(" s.atel + s.tel as VendorTel, ")
    sql.Append(" w.TStamp As [TStamp], ")
    sql.Append(" wp.mechuserid As [Mechuserid] ")
    sql.Append(" FROM")
    ' Each sales row is one part on a repair order, joined to its inventory transaction, supplier
    ' and inventory item. Only invoiced, uncredited orders with an accounts-payable transaction
    ' and a real inventory item qualify.
    sql.Append(" (((wo AS w INNER JOIN woparts As wp ON w.woid = wp.woid)")
    sql.Append(" INNER JOIN invwotrans as wt ON wt.wohitemid = wp.invhitemid AND wt.woid = w.woid)")
    sql.Append(" INNER JOIN supplier as s ON wt.supid = s.supid)")
    sql.Append(" INNER JOIN inventory as i ON wp.invinvid = i.invid")
    ' Flag type 0 equals eVendorTransSales. Because the join is on roid, one flag row matches
    ' every part row of that order.
    sql.Append(" LEFT JOIN LNFlag As V ON (w.roid = V.ID  AND v.Type = 0)")
    sql.Append(" WHERE")
    sql.Append(" wp.InvInvID > 0")
    sql.Append(" AND (V.Status is Null) AND (w.invoiceID <> 0 AND w.credid = 0) ")
    sql.Append(" AND wt.ap  = 1 ")
    ' WITH TIES needs this ORDER BY. For example, if rows 499 to 503 share one roid, all 503 rows
    ' come back.
    sql.Append(" ORDER BY w.roid")

    Return sql.ToString

  End Function
  Sub New()
    _typeID = eTransType.eVendorTransSales
  End Sub
End Class

Friend Class clsSendableVendorTransPurch
  Inherits clsSendableVendorTrans

  Public Overrides Function ReaderSQL() As String

    ' Purchases are inventory history rows marked as accounts payable, either by the note text or
    ' by the ap flag. They are keyed by h.id and flagged under type 1.
    ReaderSQL = " SELECT TOP 500 "
    ReaderSQL += " h.TransDate as TransDate,"
    ReaderSQL += " 1 as TransactionType,"
    ReaderSQL += " h.id as TransactionID,"
    ReaderSQL += " i.partnum as PartNumber,"
    ReaderSQL += " h.InventoryItemID as InvID,"
    ReaderSQL += " s.Company As SupplierName,"
    ' MiscID1 holds the supplier id, as the join to supplier on it shows.
    ReaderSQL += " CAST(h.MiscID1 as Integer) as SupID,"
    ReaderSQL += " format(h.Cost,'0.00') as CostF,"
    ReaderSQL += " format(h.CoreCost,'0.00') as CoreCostF,"
    ReaderSQL += " format(h.QTY,'0.00') as QTYF,"
    ReaderSQL += " format(i.LastList, '0.00') as SellingPriceF,"
    ReaderSQL += " i.description As PartDesc,"
    ReaderSQL += " s.atel + s.tel as VendorTel, "
    ReaderSQL += " h.TStamp As [TStamp], "
    ' The empty string keeps column 14 present, so the shared Send reads the same layout.
    ReaderSQL += " '' As [Mechuserid] "
    ReaderSQL += " FROM ((InventoryItemHistory as h LEFT JOIN LNFlag as V ON (h.id = v.ID  AND v.Type = 1))"
    ReaderSQL += " INNER JOIN inventory as i ON h.InventoryItemId = i.invid)"
    ReaderSQL += " INNER JOIN supplier as s ON (h.miscid1) = s.supid"
    ReaderSQL += " WHERE "
    ReaderSQL += " (V.Status is Null) AND "
    ReaderSQL += " (h.TransNote = 'Accounts Payable' or h.ap = 1) order by h.id "

  End Function

  Sub New()
    _typeID = eTransType.eVendorTransPurchases
  End Sub
End Class

Friend Class clsSendableVendorTransSalesCredits
  Inherits clsSendableVendorTrans

  Public Overrides Function ReaderSQL() As String
    Dim sql As New StringBuilder

    ' Flagged by roid like the sales, so the batch also ends after a whole repair order.
    sql.Append(" SELECT TOP 500 WITH TIES  ")
    sql.Append(" w.latestDate as TransDate, ")
    ' Type 9 equals eVendorTransCredits. Only core transactions with corestate 5 are taken.
    sql.Append(" 9 as TransactionType, ")
    sql.Append(" w.roid as TransactionID, ")
    sql.Append(" i.partnum As PartNumber, ")
    sql.Append(" wp.InvInvID as InvID, ")
    sql.Append(" s.Company as SupplierName, ")
    sql.Append(" CAST(wt.supid AS Integer) as SupID, ")
    ' Cost, core cost and selling price are negated while quantity keeps its sign. For example, a
    ' costea of 12.5 is sent as -12.50.
    sql.Append(" format(wt.costea * -1,'0.00') as CostF, ")
    sql.Append(" format(wt.coresea * -1 ,'0.00') as CoreCostF, ")
    sql.Append(" format(wt.qty ,'0.00') as QTYF, ")
    sql.Append(" format(wp.partsea * -1,'0.00') as SellingPriceF, ")
    sql.Append(" i.description As PartDesc, ")
    sql.Append(" (s.atel + s.tel) as VendorTel,  ")
    sql.Append(" w.TStamp As [TStamp],  ")
    sql.Append(" wp.mechuserid As [Mechuserid]  ")
    sql.Append(" FROM")
    sql.Append(" (((wo AS w INNER JOIN woparts As wp ON w.woid = wp.woid)")
    sql.Append(" INNER JOIN invwotrans as wt ON wt.wohitemid = wp.invhitemid AND wt.woid = w.woid)")
    sql.Append(" INNER JOIN supplier as s ON wt.supid = s.supid)")
    sql.Append(" INNER JOIN inventory as i ON wp.invinvid = i.invid")
    sql.Append(" LEFT JOIN LNFlag As V ON (w.roid = V.ID  AND v.Type = 9)")
    sql.Append(" WHERE")
    sql.Append(" wt.corestate=5 AND wt.ap = 1 ")
    sql.Append(" AND wp.InvInvID > 0 ")
    sql.Append(" AND (V.Status is Null) AND (w.invoiceID <> 0 AND w.credid = 0)  ")
    sql.Append(" order by w.roid ")

    Return sql.ToString

  End Function
  Sub New()
    _typeID = eTransType.eVendorTransCredits
  End Sub
End Class

Friend Class clsSendableVendorTransPartsReturn
  Inherits clsSendableVendorTrans

  Public Overrides Function ReaderSQL() As String
    Dim sql As String

    sql = " SELECT TOP 500 "
    sql += " h.tdate as TransDate,"
    ' Type 10 equals eVendorTransPartsReturn. Return lines are keyed and flagged by h.rowid.
    sql += " 10 as TransactionType,"
    sql += " h.rowid as TransactionID,"
    sql += " i.partnum as PartNumber,"
    sql += " h.invid as InvID,"
    sql += " s.Company As SupplierName,"
    sql += " h.supid as SupID,"
    sql += " format(h.Cost,'0.00') as CostF,"
    ' Core cost comes from the inventory item's last core cost, not from the return line.
    sql += " format(i.lastcorecost,'0.00') as CoreCostF,"
    sql += " format(h.QTY,'0.00') as QTYF,"
    sql += " format(i.LastList, '0.00') as SellingPriceF,"
    sql += " i.description As PartDesc,"
    sql += " (s.atel + s.tel) as VendorTel, "
    ' The row id also fills the TStamp column, keeping the shared 15-column layout.
    sql += " h.rowid As [TStamp], "
    sql += " '' As [Mechuserid] "
    sql += " FROM ((PartsReturnDet as h LEFT JOIN LNFlag as V ON (h.rowid = v.ID  AND v.Type = 10))"
    sql += " INNER JOIN inventory as i ON h.invid = i.invid)"
    sql += " INNER JOIN supplier as s ON (h.supid) = s.supid"
    sql += " WHERE "
    sql += " (V.Status is Null) ORDER BY h.rowid "

    Return sql

  End Function
  Sub New()
    _typeID = eTransType.eVendorTransPartsReturn
  End Sub
End Class
