' Periodically checks that the flagged rows of each transaction type match what the upload service
' holds, and hands the rows that differ to RemoveRow. process asks run whether a check is due,
' then for each eTransType sends the local total to GetCheckSum. Only when that call returns False
' does it walk IDs in CSINC-wide blocks, comparing the service's GetCheckSumD list with local
' values in checkMismatched. checkMismatched passes each differing ID to the inherited RemoveRow.
' All queries share the base class's conn, one command at a time.
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC
Imports System.Data.SqlClient

Friend Class clsSendableCheckSum
    Inherits clsSendableUtilsBase

    ''' <summary>
    ''' Application name for SaveSetting and GetSetting; under it, section Settings, key CHKSUM
    ''' holds the date of the last completed check.
    ''' </summary>
    Private Const NAME As String = "LANKARNET"
    ''' <summary>
    ''' Block width in IDs for both the service's GetCheckSumD request and the local Between range;
    ''' with a highest ID of 2500 the loop in process visits Cnt = 0, 1000 and 2000, three blocks.
    ''' </summary>
    Private Const CSINC As Int64 = 1000

    Public Sub New(ByVal ClientID As Int64, ByVal connection As SqlConnection, ByVal EndPointAddress As String)
        MyBase.New(ClientID, connection, EndPointAddress)

    End Sub

    ''' <summary>
    ''' Does nothing unless run returns True; the timestamp is written only after every type
    ''' finishes, so an exception part way keeps the old date and the next call retries.
    ''' </summary>
    Public Sub process()
        If run() Then
            ' getCheckSumTotal, getMaxIDTotal and getCheckSumReader each throw for a type their
            ' Select Case lacks, so a new eTransType member needs a case in all three.
            For Each TransType As clsSendableBase.eTransType In [Enum].GetValues(GetType(clsSendableBase.eTransType))
                Dim SendableChkSums As New List(Of Renranor.DallanorNET.AIUploadSVC.CheckSum)
                Using client As Renranor.DallanorNET.AIUploadSVC.AIUploadClient = AIUploadClientFactory.GetUploadClient(_EndPointAddress)

                    ' The block-by-block pass runs only when GetCheckSum returns False for the
                    ' local total; a matching total skips all per-ID work for that type.
                    If Not client.GetCheckSum(_clientID, getCheckSumTotal(TransType), TransType, New Renranor.DallanorNET.AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds())) Then
                        ' getMaxIDTotal returns 0 when no rows match, so the loop still runs once
                        ' with Cnt = 0.
                        For Cnt As Int64 = 0 To getMaxIDTotal(TransType) Step CSINC
                            Dim tmpCSList As New List(Of Renranor.DallanorNET.AIUploadSVC.CheckSum)

                            tmpCSList.InsertRange(0, client.GetCheckSumD(_clientID, Cnt, CSINC, TransType, New Renranor.DallanorNET.AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds())))

                            ''do processing here
                            checkMismatched(tmpCSList, Cnt, Cnt + CSINC, TransType)

                        Next
                    End If

                    client.Close()

                End Using
            Next
            ' Stored as a short date string in the current culture, which run reads back with
            ' IsDate and CDate.
            WriteTimeStamp(Now.ToShortDateString)
        End If
    End Sub

    Private Sub WriteTimeStamp(ByVal value As String)
        SaveSetting(NAME, "Settings", "CHKSUM", value)
    End Sub

    ''' <summary>
    ''' True when a check is due: a DaysFreq of -1 disables it, a missing or unparsable stored date
    ''' is first seeded to DaysFreq days ago, and otherwise the function falls through to False.
    ''' With DaysFreq 7 and no stored date, the seed makes the first call due; with yesterday
    ''' stored, 1 &lt; 7 gives False.
    ''' </summary>
    Private Function run() As Boolean
        Dim DaysFreq As Int64 = Renranor.DallanorNET.Client.clsSettings.GetValue("DaysFreq")
        If DaysFreq = -1 Then
            Return False
        End If

        Dim tmpTimeStamp = GetSetting(NAME, "Settings", "CHKSUM", "")

        If Not IsDate(tmpTimeStamp) Then
            WriteTimeStamp(Now.AddDays(-1 * DaysFreq).ToShortDateString)
        End If

        ' DateDiff counts calendar-day boundaries crossed; a DaysFreq of 0 makes every call due.
        If DateDiff(DateInterval.Day, CDate(GetSetting(NAME, "Settings", "CHKSUM", "")), Now) >= DaysFreq Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Passes to RemoveRow each ID whose entry is on only one side. Except uses CheckSum's own
    ''' Equals and GetHashCode; if those compare ID and value, local {(5,10),(6,12)} against service
    ''' {(5,10),(6,13),(7,1)} gives s1 {(6,12)} and s2 {(6,13),(7,1)}, so RemoveRow runs for 6 twice
    ''' and for 7 once.
    ''' </summary>
    Private Sub checkMismatched(ByVal lstCS As List(Of Renranor.DallanorNET.AIUploadSVC.CheckSum), ByVal StartCnt As Int64, ByVal EndCnt As Int64, ByVal Type As clsSendableBase.eTransType)
        Dim HashSet As IEnumerable(Of Renranor.DallanorNET.AIUploadSVC.CheckSum)
        Using Reader As IDataReader = getCheckSumReader(Type, StartCnt, EndCnt)
            HashSet = getHashSet(Reader)
        End Using

        Dim s1 As IEnumerable(Of Renranor.DallanorNET.AIUploadSVC.CheckSum) = HashSet.Except(lstCS)
        Dim s2 As IEnumerable(Of Renranor.DallanorNET.AIUploadSVC.CheckSum) = lstCS.Except(HashSet)

        Dim Final As IEnumerable(Of Renranor.DallanorNET.AIUploadSVC.CheckSum) = s1.Concat(s2)

        For Each remv As Renranor.DallanorNET.AIUploadSVC.CheckSum In Final
            RemoveRow(remv.ID, Type)
        Next

    End Sub

    ''' <summary>
    ''' Returns, for each lnflag row of the type with an ID in StartCnt..EndCnt that joins to its
    ''' table, the ID and a comparison value. That value is tSTAMP for customers, ROs and vehicles,
    ''' the ID itself for purchases, GL, vendors and parts returns, and a grouped ROID sum for
    ''' vendor sales and credits.
    ''' </summary>
    Private Function getCheckSumReader(ByVal Type As clsSendableBase.eTransType, ByVal StartCnt As Int64, ByVal EndCnt As Int64) As IDataReader
        ' Default template, kept only by the customer, RO and vehicle cases: {0} is the ID column
        ' and {1} the join plus WHERE text.
        Dim sql As String = "SELECT {0} As UID, tSTAMP FROM lnflag INNER JOIN {1} "
        Select Case Type
            Case clsSendableBase.eTransType.eVendorTransCredits, clsSendableBase.eTransType.eVendorTransSales
                ' Summing ROID grouped by ROID yields ROID times its matching row count; for
                ' example, ROID 42 joined to three wo rows gives 126.
                sql = "SELECT {0} As UID, sum(ROID) AS tSTAMP FROM lnflag INNER JOIN {1} "
                sql = String.Format(sql, "ROID", " WO ON WO.ROID = LNFlag.ID" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)
                ' Between is inclusive, so an ID equal to EndCnt also falls in the next block,
                ' whose StartCnt is the same value.
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)
                sql &= " GROUP BY ROID"

            Case clsSendableBase.eTransType.eVendorTransPurchases
                sql = "SELECT {0} As UID, InventoryItemHistory.ID AS tSTAMP FROM lnflag INNER JOIN {1} "
                sql = String.Format(sql, "InventoryItemHistory.ID", " InventoryItemHistory ON InventoryItemHistory.ID = LNFlag.ID" & " WHERE (TransNote = 'Accounts Payable' or AP = 1) AND lnflag.type = " & CType(Type, Int32).ToString)
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case clsSendableBase.eTransType.eCustomer
                sql = String.Format(sql, "cusid", " customer ON CUSTOMER.cusid = LNFlag.ID" & " WHERE not (cusid is null) AND lnflag.type = " & CType(Type, Int32).ToString)
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case clsSendableBase.eTransType.eRO
                sql = String.Format(sql, "roid", " wo ON wo.roid = LNFlag.ID" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case clsSendableBase.eTransType.eVehicle
                sql = String.Format(sql, "vehid", " vehicle ON VEHICLE.vehid = LNFlag.ID" & " WHERE not (vehid is null) AND lnflag.type = " & CType(Type, Int32).ToString)
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case clsSendableBase.eTransType.eGL
                sql = "SELECT chartofaccountsglpostingtable.rowid As UID, chartofaccountsglpostingtable.rowid FROM lnflag INNER JOIN {0} "
                sql = String.Format(sql, " chartofaccountsglpostingtable ON chartofaccountsglpostingtable.rowid = LNFlag.ID" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case clsSendableBase.eTransType.eVendor
                sql = "SELECT Supplier.supid As UID, Supplier.SupID AS tSTAMP FROM lnflag INNER JOIN supplier ON lnflag.ID = supplier.supid WHERE lnflag.type = " & CType(Type, Int32).ToString
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case clsSendableBase.eTransType.eVendorTransPartsReturn
                sql = "SELECT {0} As UID, PartsReturnDet.rowID AS tSTAMP FROM lnflag INNER JOIN {1} "
                sql = String.Format(sql, "PartsReturnDet.rowid", " PartsReturnDet ON PartsReturnDet.rowid = LNFlag.ID" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)
                sql &= String.Format(" AND LNFlag.ID Between {0} AND {1}", StartCnt, EndCnt)

            Case Else
                Throw New Exception("Unknown Type Passed")
        End Select

        ' The returned reader stays open on conn after the command is disposed. The caller reads it
        ' to the end and closes it before another command uses the connection.
        Using cmd As New SqlClient.SqlCommand(sql, conn)
            Return cmd.ExecuteReader

        End Using

    End Function

    ''' <summary>
    ''' Loads the reader into a HashSet of CheckSum. Column 0 must be an int because it is read with
    ''' GetInt32, and a NULL value in column 1 becomes 0. Rows equal under CheckSum's own equality
    ''' collapse into one entry.
    ''' </summary>
    Private Function getHashSet(ByVal Reader As IDataReader) As IEnumerable(Of Renranor.DallanorNET.AIUploadSVC.CheckSum)
        Dim hashCheckSum As HashSet(Of Renranor.DallanorNET.AIUploadSVC.CheckSum) = New HashSet(Of Renranor.DallanorNET.AIUploadSVC.CheckSum)
        Do While Reader.Read
            hashCheckSum.Add(New Renranor.DallanorNET.AIUploadSVC.CheckSum With {.ID = Reader.GetInt32(0), .CheckSumValue = IIf(Reader.IsDBNull(1), 0, Reader.GetValue(1))})
        Loop
        Return hashCheckSum
    End Function

    ''' <summary>
    ''' One number per type for the whole-table comparison: the sum of tSTAMP cast to BIGINT for
    ''' purchases, sales, credits, customers, ROs and vehicles, and the sum of IDs for GL, vendors
    ''' and parts returns. The vendor sum counts only suppliers also found in invwotrans, invtrans
    ''' or inventory.
    ''' </summary>
    Private Function getCheckSumTotal(ByVal TransType As clsSendableBase.eTransType) As Int64
        Dim sql As String = "SELECT  sum(Cast(tSTAMP As BIGINT)) FROM lnflag INNER JOIN {0} "
        Select Case TransType
            Case clsSendableBase.eTransType.eVendorTransPurchases
                sql = String.Format(sql, "  inventoryitemhistory ON lnflag.id = inventoryitemhistory.ID" & " WHERE lnflag.type = " & CType(TransType, Int32).ToString)

            Case clsSendableBase.eTransType.eVendorTransSales, clsSendableBase.eTransType.eVendorTransCredits
                sql = String.Format(sql, " wo ON lnflag.id = wo.roid" & " WHERE lnflag.type = " & CType(TransType, Int32).ToString)

            Case clsSendableBase.eTransType.eCustomer
                sql = String.Format(sql, " customer ON CUSTOMER.cusid = LNFlag.ID" & " WHERE  not (cusid is null) AND lnflag.type = " & CType(TransType, Int32).ToString)

            Case clsSendableBase.eTransType.eRO
                sql = String.Format(sql, " wo ON wo.roid = LNFlag.ID" & " WHERE lnflag.type = " & CType(TransType, Int32).ToString)

            Case clsSendableBase.eTransType.eVehicle
                sql = String.Format(sql, " vehicle ON VEHICLE.vehid = LNFlag.ID" & " WHERE  not (vehid is null) AND  lnflag.type = " & CType(TransType, Int32).ToString)

            Case clsSendableBase.eTransType.eGL
                sql = "SELECT sum(chartofaccountsglpostingtable.rowid) FROM lnflag INNER JOIN {0} "
                sql = String.Format(sql, " chartofaccountsglpostingtable ON LNFlag.id = chartofaccountsglpostingtable.rowid" & " WHERE lnflag.type = " & CType(TransType, Int32).ToString)

            Case clsSendableBase.eTransType.eVendor
                sql = "SELECT sum(supid) FROM lnflag INNER JOIN {0} "
                sql = String.Format(sql, " supplier ON supplier.supid = LNFlag.ID" & " WHERE  not (supid is null) AND lnflag.type = " & CType(TransType, Int32).ToString & " and (supid in  (select distinct supid from invwotrans) OR supid IN (select distinct supid from invtrans) OR supid IN (select distinct supid from inventory))")

            Case clsSendableBase.eTransType.eVendorTransPartsReturn
                sql = "SELECT sum(PartsReturnDet.rowid) FROM lnflag INNER JOIN {0} "
                sql = String.Format(sql, "  PartsReturnDet ON lnflag.id = PartsReturnDet.rowID" & " WHERE lnflag.type = " & CType(TransType, Int32).ToString)

            Case Else
                Throw New Exception("Unknown Type Passed")
        End Select

        Dim CheckSum As Int64 = 0

        Using cmd As New SqlCommand(sql, conn)
            Using dr As SqlDataReader = cmd.ExecuteReader

                Do While dr.Read
                    CheckSum += CLng(Nx(Of Object)(dr, 0))
                Loop

            End Using

            Return CheckSum

        End Using

    End Function

    Private Function getMaxIDTotal(ByVal Type As clsSendableBase.eTransType) As Int64
        Dim sql As String = "SELECT max(id) FROM lnflag INNER JOIN {0} "
        Select Case Type
            Case clsSendableBase.eTransType.eVendorTransSales, clsSendableBase.eTransType.eVendorTransCredits
                sql = String.Format(sql, " wo ON lnflag.id = wo.roid" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eVendorTransPurchases
                sql = "SELECT max(inventoryitemhistory.id) FROM lnflag INNER JOIN {0} "
                sql = String.Format(sql, " inventoryitemhistory ON lnflag.id = inventoryitemhistory.id" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eCustomer
                sql = String.Format(sql, " customer ON CUSTOMER.cusid = LNFlag.ID" & " WHERE  not (cusid is null) AND lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eRO
                sql = String.Format(sql, " wo ON wo.roid = LNFlag.ID" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eVehicle
                sql = String.Format(sql, " vehicle ON VEHICLE.vehid = LNFlag.ID" & " WHERE  not (vehid is null) AND  lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eGL
                sql = String.Format(sql, " chartofaccountsglpostingtable ON LNFlag.id = chartofaccountsglpostingtable.rowid" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eVendor
                sql = String.Format(sql, " supplier ON lnflag.id = supplier.supid" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)

            Case clsSendableBase.eTransType.eVendorTransPartsReturn
                sql = String.Format(sql, " PartsReturnDet ON lnflag.id = PartsReturnDet.rowid" & " WHERE lnflag.type = " & CType(Type, Int32).ToString)

            Case Else
                Throw New Exception("Unknown Type Passed")
        End Select

        Using cmd As New SqlCommand(sql, conn)
            Try
                ' When nothing matches, MAX gives NULL; converting that DBNull to Int64 on return
                ' raises InvalidCastException, which is caught to give 0.
                Return cmd.ExecuteScalar
            Catch ex As InvalidCastException
                Return 0
            End Try

        End Using

    End Function

End Class
