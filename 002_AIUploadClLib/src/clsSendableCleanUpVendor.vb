' Vendor-client cleanup that appends to the base customer and vehicle query the ROIDs of invoiced
' work orders having inventory-history rows but no invwotrans row.
Imports System.Data.SqlClient
Imports System.Text

Class clsSendableCleanUpVendor
    Inherits clsSendableCleanUp

    Public Sub New(ByVal ClientID As Int64, ByVal connection As SqlConnection, ByVal EndPointAddress As String)
        MyBase.New(ClientID, connection, EndPointAddress)

    End Sub

    Protected Overrides Function getBaseSQL() As String
        Dim sb As New StringBuilder(MyBase.getBaseSQL)

        sb.Append(" UNION ALL ")
        ' Type 0 marks these rows so Process leaves them out of its returned count; distinct keeps
        ' one row per ROID.
        sb.Append(" select distinct roid, 0 ")
        sb.Append(" FROM ")
        sb.Append(" (wo inner join InventoryItemHistory H ON (wo.woid= convert(int, h.MiscID1) AND sourcemod = 2)) ")
        sb.Append(" LEFT JOIN invwotrans IT ON IT.woid = wo.woid ")
        sb.Append(" WHERE wo.invoiceid > 0 And wo.woid > 0 And IT.woid Is null ")

        Return sb.ToString()
    End Function
End Class
