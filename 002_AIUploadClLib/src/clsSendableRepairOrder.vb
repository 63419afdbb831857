''' <summary>
''' Reads a batch of repair-order headers from the wo table and fetches each header's line items
''' from woparts. For headers with a nonzero WOID it also fetches advance payments from
''' wopaymentadv, then uploads all three lists in one SendRO call. Send depends on the column order
''' of the ReaderSQL query, and it classifies each header to choose which woparts key to filter by.
''' Both helper queries run on the constructor's connection while the header reader is still being
''' read. The roid of each header read is kept in _id, and SenderObj is closed when Send ends,
''' whether it returns or throws.
''' </summary>
Friend Class clsSendableRepairOrder
    Inherits clsSendableBase
    ''' <summary>
    ''' Only chooses which woparts column GetRODetailsSQL filters on; the member values are never
    ''' sent or stored.
    ''' </summary>
    Private Enum ROTYPE
        eEst
        eWO
        eInv
        eCred
    End Enum
    ''' <summary>
    ''' Formatted into the TOP clause of ReaderSQL, so one Send call uploads at most 25 repair
    ''' orders.
    ''' </summary>
    Const TopCount As Integer = 25

    ''' <summary>
    ''' Used by GetRODetails and GetROPayments but never opened or closed here, so the caller must
    ''' have it open before Send runs.
    ''' </summary>
    Dim conn As SqlClient.SqlConnection
    Public Overrides Function ReaderSQL() As String
        ' Send reads every column by ordinal, so this SELECT order must match its indexes; for
        ' example, ordinal 11 is invoicetime and 33 is WOTime, each paired with a date read
        ' earlier. The isnull wrappers make a missing invoice or credit id arrive as 0, which
        ' Send's classification treats as absent. The LEFT JOIN matches LNFlag rows by roid and
        ' this class's type id.
        Return String.Format("SELECT TOP {0} roid, vehid, cusid, " & _
                                "wodate, txtOdometer, Summary, " & _
                                "isnull(invoiceid, 0) as invoiceid, " & _
                                "latestdate, isnull(credid, 0) as credid , " & _
                                "invoicedate,  " & _
                                "isnull(stateandnumber, '') as stateandnumber, " & _
                                "invoicetime as InvTime, " & _
                                "cmbServiceWriter, woid, ponum, insurencedeductible, " & _
                                            "archive, tstamp, [screenparts], [screenlabour], " & _
                                            "[screenTotPartsDisc], [screenTotLabourDisc], [screentotdiscount], " & _
                                            "[screenother], [screenLevy], " & _
                                            "[screensubtotal], [screentx1], [screentx2], [screentotal], " & _
                                            "[paymentinadvance], [txtTotalPerMargin], [txtPartPerMargin], [txtLabourPerMargin] " & _
                                            ",[WOTime] " & _
                                            ",[chkVoid] " & _
                                            ",[WOdeleted] " & _
                                            ",[estid] " & _
                                            ",[chkEstPending] " & _
                                            ",[chkWorkOrderComplete] " & _
                                            ",left([txtCustomerRequests], 255) " & _
                                            ",[purged] " & _
                                            ",left([OPTIONSnotetocustomer], 255) " & _
                                            ",[cmbDepartment] " & _
                                            ",[cmbBay] " & _
                                            ",[cmbAdvertisement] " & _
                                            ",[WOorPWOorEorINVorCRED] " & _
                                            "FROM wo LEFT JOIN LNFlag ON (wo.roid = LNFlag.ID AND Type = {1}) " & _
                                            "WHERE (estid > 0 or woid > 0 or invoiceid > 0 or credid > 0) AND (purged = 0) AND (Status is null) AND not (cusid is null) order by roid", TopCount, CInt(_typeID))
    End Function

    ''' <summary>
    ''' Builds one ROHeader per reader row and appends that order's detail lines and payments to
    ''' batch-wide lists as it goes. It then makes a single SendRO call for the whole batch and
    ''' returns its result. Nothing is uploaded until the reader is exhausted, so an exception on
    ''' any row aborts the whole batch.
    ''' </summary>
    Public Overrides Function Send(ByVal SenderObj As Renranor.DallanorNET.AIUploadSVC.AIUploadClient, ByVal oReader As System.Data.IDataReader, ByVal ClientID As Long) As Boolean
        Dim ROList As New List(Of Renranor.DallanorNET.AIUploadSVC.ROHeader)
        Dim RODetailsList As New List(Of Renranor.DallanorNET.AIUploadSVC.RODetail)
        Dim PayList As New List(Of Renranor.DallanorNET.AIUploadSVC.ROPayment)
        Dim i As Integer = 0

        Try
            While oReader.Read

                Dim rv As New Renranor.DallanorNET.AIUploadSVC.ROHeader
                With rv

                    .Client_ROID = Nx(Of Int32)(oReader, 0)
                    .Client_Vehid = Nx(Of Int32)(oReader, 1)
                    .Client_Cusid = Nx(Of Int32)(oReader, 2)

                    Try
                        ' Date and time come from separate columns, 3 and 33; if combining them
                        ' throws, the Catch keeps the date alone, so WODate is either MM/dd/yyyy
                        ' or that followed by a short time.
                        .WODate = AsSQLDate(Nx(Of Date)(oReader, 3)).ToString("MM/dd/yyyy") + " " + Nx(Of Date)(oReader, 33).ToShortTimeString

                    Catch ex As Exception
                        .WODate = AsSQLDate(Nx(Of Date)(oReader, 3)).ToString("MM/dd/yyyy")
                    End Try


                    .Odomter = Nx(Of Int32)(oReader, 4)
                    .Summary = Nx(oReader, 5)
                    .InvoiceID = Nx(Of Int32)(oReader, 6)
                    .LatestDate = AsSQLDate(Nx(Of Date)(oReader, 7)).ToString("MM/dd/yyyy")
                    .Credid = Nx(Of Int32)(oReader, 8)

                    Try
                        ' Same fallback as WODate, pairing invoicedate with invoicetime at ordinal
                        ' 11.
                        .InvoiceDate = AsSQLDate(Nx(Of Date)(oReader, 9)).ToString("MM/dd/yyyy") + " " + Nx(Of Date)(oReader, 11).ToShortTimeString

                    Catch ex As Exception
                        .InvoiceDate = AsSQLDate(Nx(Of Date)(oReader, 9)).ToString("MM/dd/yyyy")

                    End Try


                    .StateAndNumber = Nx(oReader, 10)
                    .ServiceWriter = Nx(oReader, 12)

                    .WOID = Nx(Of Int32)(oReader, 13)
                    .PoNumber = Nx(oReader, 14)
                    .InsurenceDeductible = Nx(Of Double)(oReader, 15)
                    .Archive = Nx(Of Int32)(oReader, 16)
                    .TStamp = Nx(Of Int32)(oReader, 17)
                    .ScreenParts = Nx(Of Double)(oReader, 18)
                    .ScreenLab = Nx(Of Double)(oReader, 19)
                    .ScreenTotPartDisc = Nx(Of Double)(oReader, 20)
                    .ScreenTotLabDisc = Nx(Of Double)(oReader, 21)
                    .ScreenTotDisc = Nx(Of Double)(oReader, 22)
                    .ScreenOther = Nx(Of Double)(oReader, 23)
                    .ScreenLevy = Nx(Of Double)(oReader, 24)
                    .ScreenSubTotal = Nx(Of Double)(oReader, 25)
                    .ScreenTX1 = Nx(Of Double)(oReader, 26)
                    .ScreenTX2 = Nx(Of Double)(oReader, 27)
                    .ScreenTotal = Nx(Of Double)(oReader, 28)
                    .PaymentInAdv = Nx(Of Double)(oReader, 29)
                    .ROMargin = Nx(Of Double)(oReader, 30)
                    .ROPartsMargin = Nx(Of Double)(oReader, 31)
                    .ROLabMargin = Nx(Of Double)(oReader, 32)
                    ' These flag columns are read as Int16 and any nonzero value becomes True,
                    ' while purged at ordinal 40 is read directly as Boolean.
                    .WOVoid = (Nx(Of Int16)(oReader, 34) <> 0)
                    .WODeleted = (Nx(Of Int16)(oReader, 35) <> 0)
                    .EstID = Nx(Of Int32)(oReader, 36)
                    .EstPending = (Nx(Of Int16)(oReader, 37) <> 0)
                    .WOComplete = (Nx(Of Int16)(oReader, 38) <> 0)
                    .CustomerRequests = Nx(oReader, 39)
                    .Purged = Nx(Of Boolean)(oReader, 40)
                    .NoteToCustomer = Nx(oReader, 41)
                    .Dept = Nx(oReader, 42)
                    .Bay = Nx(oReader, 43)
                    .Advert = Nx(oReader, 44)
                    .ROState = Nx(oReader, 45)

                End With

                'Get RODetail Records From Client 
                Dim RepairOrderType As ROTYPE
                Dim RepairOrderID As Long

                With rv


                    ' Precedence is credit, invoice, work order, then estimate. A row with woid
                    ' 12, invoiceid 40 and credid 0 becomes eInv with ID 40, so its lines are
                    ' fetched where invoiceid = 40. A row with no id above zero throws, which ends
                    ' Send without uploading.
                    If .Credid > 0 Then
                        RepairOrderType = ROTYPE.eCred
                        RepairOrderID = .Credid
                    ElseIf .InvoiceID > 0 Then
                        RepairOrderType = ROTYPE.eInv
                        RepairOrderID = .InvoiceID
                    ElseIf .WOID > 0 Then
                        RepairOrderType = ROTYPE.eWO
                        RepairOrderID = .WOID
                    ElseIf .EstID > 0 Then
                        RepairOrderType = ROTYPE.eEst
                        RepairOrderID = .EstID
                    Else
                        RepairOrderID = 0
                        Throw New Exception("Undefined RO Type")
                    End If
                End With
                ' Each detail line carries this header's Client_ROID, and lines are appended in
                ' header order.
                RODetailsList.InsertRange(RODetailsList.Count, GetRODetails(rv.Client_ROID, RepairOrderType, RepairOrderID))

                ' Payments are looked up by WOID even when the order was classified as an invoice
                ' or credit, and are skipped when WOID is 0.
                If (rv.WOID <> 0) Then
                    PayList.InsertRange(PayList.Count, GetROPayments(rv.Client_ROID, rv.WOID))
                End If


                ' _id grows by one slot per header, so index i matches the header's position in
                ' ROList and holds the roid from ordinal 0.
                ReDim Preserve _id(i)
                _id(i) = oReader.GetInt32(0)
                ROList.Add(rv)

                i += 1
            End While

            ' Credentials are wrapped in a new UID for this upload, and the service's boolean
            ' reply becomes Send's result.
            Return SenderObj.SendRO(ClientID, ROList.ToArray(), RODetailsList.ToArray(), PayList.ToArray(), New Renranor.DallanorNET.AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds()))


        Finally
            ' Runs on success and on failure alike, so SenderObj is always closed when Send ends
            ' and is not left open for another call.
            RODetailsList.Clear()
            ROList.Clear()
            PayList.Clear()
            SenderObj.Close()
        End Try


    End Function


    ''' <summary>
    ''' GetRODetails reads these columns by ordinal, so the order must match its indexes. presetpkg
    ''' (13) and presetheader (14) are not copied to the RODetail, but they decide whether its
    ''' amounts are zeroed.
    ''' </summary>
    Private Function GetRODetailsSQL(ByVal RepairOrderType As ROTYPE) As String
        Dim strSQL As New Text.StringBuilder
        strSQL.Append("SELECT qty ")
        strSQL.Append(", hrs")
        strSQL.Append(", description")
        strSQL.Append(", partsea")
        strSQL.Append(", labour")
        strSQL.Append(", tx")
        strSQL.Append(", c")
        strSQL.Append(", ok")
        strSQL.Append(", needed")
        strSQL.Append(", skip")
        strSQL.Append(", mechuserid")
        strSQL.Append(", total ")
        strSQL.Append(", linenum")
        strSQL.Append(", presetpkg ")
        strSQL.Append(", presetheader")
        strSQL.Append(",[totparts]")
        strSQL.Append(",[totpartsdo]")
        strSQL.Append(",[totlabdo]")
        strSQL.Append(",[invinvid]")
        strSQL.Append(",[invsupid]")
        strSQL.Append(",[discpart]")
        strSQL.Append(",[disclab]")
        strSQL.Append(",[discpartper]")
        strSQL.Append(",[disclabper]")
        strSQL.Append(",[SalesClass]")

        strSQL.Append(" FROM woparts WHERE ")

        ' Only the filter column varies with the order type; the caller binds @ID.
        Select Case RepairOrderType
            Case ROTYPE.eCred
                strSQL.Append("credid = @ID ")
            Case ROTYPE.eEst
                strSQL.Append("estid = @ID ")
            Case ROTYPE.eInv
                strSQL.Append("invoiceid = @ID ")
            Case ROTYPE.eWO
                strSQL.Append("woid = @ID ")
            Case Else
                Throw New Exception("Invalid Repair Order Type")
        End Select
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Returns every woparts line for one order, possibly none, with ROID set to the header's roid
    ''' rather than to RepairOrderID. An ID of 0 is rejected before any query runs.
    ''' </summary>
    Private Function GetRODetails(ByVal roid As Long, ByVal RepairOrderType As ROTYPE, ByVal RepairOrderID As Long) As List(Of Renranor.DallanorNET.AIUploadSVC.RODetail)
        Dim RODetailsList As New List(Of Renranor.DallanorNET.AIUploadSVC.RODetail)
        If RepairOrderID = 0 Then
            Throw New Exception("Invalid Repair Order ID Passed")
        End If
        Using cmd As New SqlClient.SqlCommand
            cmd.Connection = conn
            cmd.CommandText = GetRODetailsSQL(RepairOrderType)
            cmd.Parameters.AddWithValue("@ID", RepairOrderID)
            Using oReader = cmd.ExecuteReader()
                While oReader.Read
                    Dim rv As New Renranor.DallanorNET.AIUploadSVC.RODetail

                    With rv
                        .ROID = roid
                        ' Amounts pass through Decimal so Math.Round rounds to four places with
                        ' midpoints going to even, e.g. 0.12345 becomes 0.1234.
                        .QTY = Math.Round(CDec(Nx(Of Double)(oReader, 0)), 4)
                        .Hrs = Math.Round(CDec(Nx(Of Double)(oReader, 1)), 4)
                        .Description = Nx(oReader, 2)
                        .PartsEa = Math.Round(CDec(Nx(Of Double)(oReader, 3)), 4)
                        .Labour = Math.Round(CDec(Nx(Of Double)(oReader, 4)), 4)
                        .TX = Nx(oReader, 5)
                        .C = Nx(Of Int16)(oReader, 6)
                        .OK = Nx(oReader, 7)
                        .Needed = Nx(oReader, 8)
                        .Skip = Nx(oReader, 9)
                        .MechuserID = Nx(oReader, 10)
                        .Total = Math.Round(CDec(Nx(Of Double)(oReader, 11)), 4)
                        .LineNum = Nx(Of Int16)(oReader, 12)
                        .TotalParts = Math.Round(CDec(Nx(Of Double)(oReader, 15)), 4)
                        .TotalPartsDo = Math.Round(CDec(Nx(Of Double)(oReader, 16)), 4)
                        .TotalLabDo = Math.Round(CDec(Nx(Of Double)(oReader, 17)), 4)
                        .InvID = Nx(Of Int32)(oReader, 18)
                        .SupID = Nx(Of Int32)(oReader, 19)
                        .DiscountParts = Math.Round(CDec(Nx(Of Double)(oReader, 20)), 4)
                        .DiscountLab = Math.Round(CDec(Nx(Of Double)(oReader, 21)), 4)
                        .DiscountPartPer = Math.Round(CDec(Nx(Of Double)(oReader, 22)), 4)
                        .DiscountLabPer = Math.Round(CDec(Nx(Of Double)(oReader, 23)), 4)
                        .SalesClass = Nx(oReader, 24)

                        ' Rows with presetpkg 1 and presetheader 0 upload with Hrs, PartsEa,
                        ' Labour, Total and TotalParts at 0. QTY, TotalPartsDo, TotalLabDo and the
                        ' discount fields keep their values, so such a line with total 45.5 is
                        ' sent with Total 0.
                        If (Nx(Of Int16)(oReader, 13) = 1) And (Nx(Of Int16)(oReader, 14) = 0) Then
                            .Hrs = 0
                            .PartsEa = 0
                            .Labour = 0
                            .Total = 0
                            .TotalParts = 0
                        End If
                    End With
                    RODetailsList.Add(rv)
                End While
                ' The reader must be closed before the next command on conn opens its own, so End
                ' Using closes it, also after an error.
            End Using
        End Using
        Return RODetailsList
    End Function

    ''' <summary>
    ''' Returns the wopaymentadv rows for one work order whose from1 starts with WO, each tagged
    ''' with the header's roid. Payments are rounded to two places, and the transaction date carries
    ''' no time.
    ''' </summary>
    Private Function GetROPayments(ByVal roid As Long, ByVal woid As Long) As List(Of Renranor.DallanorNET.AIUploadSVC.ROPayment)
        Dim ROPayList As New List(Of Renranor.DallanorNET.AIUploadSVC.ROPayment)
        Dim strSQL As String = "SELECT trandate, payment, type FROM wopaymentadv WHERE from1 like 'WO%' AND id = @id"
        Using cmd As New SqlClient.SqlCommand(strSQL, conn)
            cmd.Parameters.AddWithValue("@id", woid)
            Using payReader = cmd.ExecuteReader()
                While payReader.Read
                    Dim rop As New Renranor.DallanorNET.AIUploadSVC.ROPayment()
                    With rop
                        .Client_ROID = roid
                        .TranDate = AsSQLDate(Nx(Of Date)(payReader, 0)).ToString("MM/dd/yyyy")
                        .Payment = Math.Round(CDec(Nx(Of Double)(payReader, 1)), 2)
                        .Paytype = Nx(payReader, 2)
                    End With
                    ROPayList.Add(rop)
                End While
            End Using
        End Using
        Return ROPayList
    End Function

    ''' <summary>
    ''' _typeID fixes the LNFlag Type that ReaderSQL joins on; the connection is stored, not opened.
    ''' </summary>
    Public Sub New(ByVal connection As SqlClient.SqlConnection)
        _typeID = eTransType.eRO
        conn = connection
    End Sub
End Class
