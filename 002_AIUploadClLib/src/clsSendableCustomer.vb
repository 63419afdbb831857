' Uploads up to 500 customers that have a cusid and are not flagged in LNFlag under type 3. The
' query picks one phone number per customer. Send packs each row into a service Customer, skips
' keys already in _id, and sends the whole list in one SendCustomers call. Once any row is kept,
' _id holds exactly the cusids of this batch.
Imports System.Data
Imports AIUploadClLib.Renranor.DallanorNET

Friend Class clsSendableCustomer
  Inherits clsSendableBase
  Public Overrides Function ReaderSQL() As String

    ' The LEFT JOIN with Status is null keeps a customer that has no flag row of this type, or
    ' whose flag row has an empty Status. The phone is taken from the first option that is set:
    ' home, then business, then cell, otherwise home. For example, opthome 0 and optbus 1 give
    ' abtel + '-' + btel.
    Return String.Format("SELECT TOP {0} cusid, company, fname, lname, street, city, province, postal, " & _
            " [bustel] = CASE WHEN opthome = 1 THEN ahtel + '-' + htel " & _
            "  WHEN optbus = 1 THEN  abtel+'-'+ btel " & _
            "  WHEN optcell = 1 THEN  acell+'-'+ cell " & _
            "  ELSE  ahtel+'-'+ htel  END , " & _
            " email, chksolicit, tstamp, adddate " & _
            " FROM customer LEFT JOIN LNFlag ON (customer.cusid = LNFlag.ID AND Type = {1}) WHERE Status is null AND not (cusid is null) ORDER BY cusid ", TopCount, CInt(Me._typeID))
  End Function
  Public Overrides Function Send(ByVal SenderObj As AIUploadSVC.AIUploadClient, ByVal oReader As IDataReader, ByVal ClientID As Long) As Boolean
    Dim customers As New List(Of AIUploadSVC.Customer)
    Dim cnt As Integer
    Dim c As AIUploadSVC.Customer

    Try
      cnt = 0
      While oReader.Read()

        ' A row whose cusid is already recorded in _id is skipped.
        If _id IsNot Nothing AndAlso _id.Contains(oReader.GetInt32(0)) Then
          Continue While
        End If

        c = New AIUploadSVC.Customer
        With c
          .Client_CusID = Util.Nx(Of Integer)(oReader, 0)
          .Company = Util.Nx(oReader, 1)
          .FName = Util.Nx(oReader, 2)
          .LName = Util.Nx(oReader, 3)
          .Street = Util.Nx(oReader, 4)
          .City = Util.Nx(oReader, 5)
          .Province = Util.Nx(oReader, 6)
          .Postal = Util.Nx(oReader, 7)
          .Cust_Tel = Util.Nx(oReader, 8)
          .Email = Util.Nx(oReader, 9)
          ' This column is read directly as an Int32, without the Nx handling used on the other
          ' columns.
          .Solicit = CShort(oReader.GetInt32(10))
          .TStamp = Util.Nx(Of Integer)(oReader, 11)
          .DateAdded = Util.AsSQLDate(Util.Nx(Of DateTime)(oReader, 12)).ToString("MM/dd/yyyy")
        End With
        ' _id is resized to cnt+1 entries and overwritten from index 0. After the loop, it holds
        ' only the cusids kept in this batch.
        ReDim Preserve _id(cnt)
        _id(cnt) = oReader.GetInt32(0)
        customers.Add(c)
        cnt += 1
      End While
      Return SenderObj.SendCustomers(ClientID, customers.ToArray, New AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds))
    Catch ex As Exception
      Throw ex
    Finally
      customers.Clear()
    End Try
  End Function

  Sub New()
    _typeID = eTransType.eCustomer
  End Sub

End Class
