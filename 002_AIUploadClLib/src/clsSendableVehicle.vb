' Uploads up to 500 vehicles that have no LNFlag entry of type 4 (the eVehicle value), each
' carrying its owner's cusid. Send maps each row to a service Vehicle by column position and skips
' vehids already in _id. It sends the list in one SendVehicles call and leaves _id holding this
' batch's vehids.
Imports System.Data
Imports AIUploadClLib.Renranor.DallanorNET

Friend Class clsSendableVehicle
  Inherits clsSendableBase
  Public Overrides Function ReaderSQL() As String
    ' The column order here must match the indexes read in Send: 0 is vehid, 9 is the owner's
    ' cusid and 12 is AlldataCarID.
    Return String.Format("SELECT TOP {0} vehid, plate, [year], make, model, vin, engsize, Odometer, UnitNo, vehicle.cusid, " & _
                         " vehicle.tstamp, vehicle.AAIACarID, vehicle.AlldataCarID" & _
                          " FROM vehicle  " & _
                         " LEFT JOIN LNFlag ON (vehicle.vehid = LNFlag.ID AND Type = {1}) WHERE Status is null ORDER BY vehid", _
                         TopCount, CInt(Me._typeID))
  End Function

  Public Overrides Function Send(ByVal SenderObj As AIUploadSVC.AIUploadClient, ByVal oReader As IDataReader, ByVal ClientID As Long) As Boolean
    Dim vehicles As New List(Of AIUploadSVC.Vehicle)
    Dim cnt As Integer
    Dim v As AIUploadSVC.Vehicle

    Try
      cnt = 0
      While oReader.Read()

        If _id IsNot Nothing AndAlso _id.Contains(oReader.GetInt32(0)) Then
          Continue While
        End If

        v = New AIUploadSVC.Vehicle
        With v
          .Client_Vehid = Util.Nx(Of Integer)(oReader, 0)
          .Plate = Util.Nx(oReader, 1)
          ' A null year becomes an empty string; any other value is converted to text. IIf
          ' evaluates both arguments, so Item("year") is read in either case.
          .Year = IIf(oReader.IsDBNull(2), "", oReader.Item("year")).ToString()
          .Make = Util.Nx(oReader, 3)
          .Model = Util.Nx(oReader, 4)
          .VIN = Util.Nx(oReader, 5)
          .EngSize = Util.Nx(oReader, 6)
          ' The odometer is sent as text, converted from the integer read from the column.
          .Odometer = Util.Nx(Of Integer)(oReader, 7).ToString()
          .UnitNo = Util.Nx(oReader, 8)
          .Client_CusID = Util.Nx(Of Integer)(oReader, 9)
          .TimeStamp = Util.Nx(Of Integer)(oReader, 10)
          .AAIAID = Util.Nx(oReader, 11)
          .ALLDATACarID = Util.Nx(oReader, 12)
        End With
        ' _id is resized to cnt+1 and overwritten from index 0, ending with exactly the vehids
        ' kept in this batch.
        ReDim Preserve _id(cnt)
        _id(cnt) = oReader.GetInt32(0)
        vehicles.Add(v)
        cnt += 1
      End While
      Return SenderObj.SendVehicles(ClientID, vehicles.ToArray, New AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds))
    Catch ex As Exception
      Throw ex
    Finally
      vehicles.Clear()
    End Try
  End Function

  Sub New()
    _typeID = eTransType.eVehicle
  End Sub
End Class
