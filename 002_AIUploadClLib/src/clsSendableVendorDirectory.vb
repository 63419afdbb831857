''' <summary>
''' Uploads suppliers that appear in invwotrans, invtrans or inventory, reading at most TopCount
''' rows per batch ordered by supid. Send turns each supid not already in _id into a Vendor and
''' records that supid. It then sends the whole list in one SendVendors call with fresh credentials
''' and returns the service's result.
''' </summary>
Friend Class clsSendableVendorDirectory

    Inherits clsSendableBase

    Public Overrides Function ReaderSQL() As String
        ' With SQL string concatenation, atel '905' and tel '1234567' give '905-1234567'. The LEFT
        ' JOIN matches LNFlag rows by supid and this class's vendor type id.
        Return String.Format("SELECT TOP {0}  supid, company, atel + '-' + tel  FROM supplier LEFT JOIN LNFlag ON (supplier.supid = LNFlag.ID AND Type = {1}) WHERE Status is null AND not (supid is null) AND (supid IN (select distinct supid from invwotrans) OR supid IN (select distinct supid from invtrans) OR supid IN (select distinct supid from inventory)) order by supid", TopCount, CInt(_typeID))

    End Function

    Public Overrides Function Send(ByVal SenderObj As Renranor.DallanorNET.AIUploadSVC.AIUploadClient, ByVal oReader As System.Data.IDataReader, ByVal ClientID As Long) As Boolean
        Dim VenList As New List(Of Renranor.DallanorNET.AIUploadSVC.Vendor)
        Dim i As Integer
        Try
            i = 0
            While oReader.Read

                ' Skips any supid already held in _id, so a supid repeated within the rows is sent
                ' once.
                If (_id Is Nothing) OrElse ((_id IsNot Nothing) AndAlso Not _id.Contains(oReader.GetInt32(0))) Then

                    Dim ven As New Renranor.DallanorNET.AIUploadSVC.Vendor
                    With ven
                        .ClientSupID = Nx(Of Int32)(oReader, 0)
                        .SupplierName = Nx(oReader, 1)
                        .VendorTel = Nx(oReader, 2)


                    End With
                    ReDim Preserve _id(i)
                    _id(i) = oReader.GetInt32(0)
                    VenList.Add(ven)
                    i += 1
                End If
            End While

            Return SenderObj.SendVendors(ClientID, VenList.ToArray, New Renranor.DallanorNET.AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds()))

        Catch ex As Exception
            Throw ex
        Finally
            VenList.Clear()
        End Try
    End Function

    Public Sub New()
        _typeID = eTransType.eVendor
    End Sub
End Class
