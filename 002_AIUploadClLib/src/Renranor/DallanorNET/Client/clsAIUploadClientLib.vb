' Runs one upload pass from a local SQL database to the upload service. clsSettings keeps
' process-wide values in a shared dictionary, and clsAIUploadClientLib copies those values when it
' is constructed. Send opens one connection, fetches server-side settings and then runs the data
' steps in a fixed order, each step gated on the result of the one before. Each data step goes
' through UploadGeneric, which reads rows, sends them over a new WCF client and records every sent
' ID in LNFlag. Progress reaches callers only through StatusChanged.
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC
Imports AIUploadSec
Imports System.Data.SqlClient

Namespace Renranor.DallanorNET.Client

    Public Class clsSettings
        Implements IDisposable

        ''' <summary>
        ''' Shared, so every clsSettings instance and every clsAIUploadClientLib reads and writes
        ''' the same values for the life of the process.
        ''' </summary>
        Private Shared dicSettings As New Dictionary(Of String, Object)


        ''' <summary>
        ''' Adds or replaces the key, so callers write settings as settings("ConnStr") = "..." on
        ''' any instance.
        ''' </summary>
        Default Public WriteOnly Property SetValue(ByVal Key As String) As Object
            Set(ValueObj As Object)
                dicSettings(Key) = ValueObj
            End Set
        End Property
        ''' <summary>
        ''' Throws KeyNotFoundException for an unseeded key, which is why a clsSettings instance
        ''' must be created before clsAIUploadClientLib is constructed.
        ''' </summary>
        Friend Shared ReadOnly Property GetValue(ByVal Key As String) As Object
            Get
                Return dicSettings(Key)
            End Get
        End Property

        Public Sub New()

            ' Seeds defaults only for keys not yet present, so a new instance never overwrites
            ' values set earlier.
            If Not dicSettings.ContainsKey("ClientID") Then dicSettings.Add("ClientID", 0)
            If Not dicSettings.ContainsKey("Tel") Then dicSettings.Add("Tel", "")
            If Not dicSettings.ContainsKey("DaysFreq") Then dicSettings.Add("DaysFreq", 7)
            If Not dicSettings.ContainsKey("ConnStr") Then dicSettings.Add("ConnStr", "")
            If Not dicSettings.ContainsKey("UploadEndPoint") Then dicSettings.Add("UploadEndPoint", "")

        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean = False ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' The dictionary is shared, so disposing one holder leaves the values for
                    ' clsAIUploadClientLib and every other holder.
                End If

            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    Public Class clsAIUploadClientLib
        Implements IDisposable

        Private _clientID As Long

        Private conn As SqlConnection
        Private _EndPointAddress As String
        Private _Tel As String

        ''' <summary>
        ''' Every raise in this class passes False for IsException.
        ''' </summary>
        Public Event StatusChanged(ByVal Status As String, ByVal IsException As Boolean)
        Public Sub New()

            _Tel = clsSettings.GetValue("Tel").ToString
            ' Relies on an implicit conversion from Object to Long; the seeded Integer 0 converts,
            ' and a non-numeric value would throw InvalidCastException.
            _clientID = clsSettings.GetValue("ClientID")
            _EndPointAddress = clsSettings.GetValue("UploadEndPoint").ToString

            ' Pushes the identity into clsCreds here, so a later change to the settings is not
            ' seen until a new instance is built.
            clsCreds.Tel = _Tel
            clsCreds.ClientID = _clientID

        End Sub
        Public Sub Send()

            Dim rv As Integer
            Dim Settings As ClientUploadSettings
            ' There is no Catch, so failures reach the caller after Finally has closed the
            ' connection and reported completion.
            Try

                RaiseEvent StatusChanged("Start of Extract", False)

                ' MARS is forced because UploadGeneric runs LNFlag inserts on this connection
                ' while its reader is still open. For example, "Server=a;Database=b" becomes
                ' "Server=a;Database=b;MultipleActiveResultSets=true", and a string that already
                ' contains the exact suffix is left alone.
                conn = New SqlConnection(clsSettings.GetValue("ConnStr").ToString & IIf(clsSettings.GetValue("ConnStr").ToString.Contains(";MultipleActiveResultSets=true"), "", ";MultipleActiveResultSets=true").ToString)

                conn.Open()
                Settings = SendClientSettings()

                ' With rv at 1, the GL, vendor and checksum block is skipped unless the customer,
                ' vehicle and repair-order chain reaches CleanUp and CleanUp returns 0; a disabled
                ' upload leaves it at 1.
                rv = 1
                RaiseEvent StatusChanged("Results: " & Settings.ToString, False)

                ' Runs before the Supported check, so the browser flag is written even for an
                ' unsupported customer.
                SetMiscSettings("ln_ShowBrowser", IIf(Settings.DisplayBrowser, "True", "False").ToString)

                If Settings.Supported = False Then
                    RaiseEvent StatusChanged("Customer Unsupported", False)
                    ' Exit Sub still passes through Finally, so the connection closes and "Extract
                    ' Complete" is raised.
                    Exit Sub
                End If

                If Settings.UploadEnabled Then

                    ' UploadGeneric returns 0 only when its query finds no rows and 1 after a
                    ' send, so with customer rows the result is 1 and vehicles, repair orders and
                    ' CleanUp are skipped.
                    If (SendCustomers() = 0) Then
                        If (SendVehicles() = 0) Then
                            If (SendRepairOrders() = 0) Then
                                rv = CleanUp(Settings.UploadVendorTrans)
                            End If
                        End If
                    End If
                Else
                    RaiseEvent StatusChanged("Upload Disabled", False)
                End If

                If rv = 0 Then

                    If Settings.UploadGL Then
                        rv = SendGL()
                    End If
                    If Settings.UploadVendorTrans And rv = 0 Then
                        rv = SendVendors()
                        If rv = 0 Then
                            ' All four vendor transaction steps run once vendors return 0, and
                            ' their results are summed, so the checksum runs only if every one
                            ' returns 0.
                            rv += SendVendorTransPurch()
                            rv += SendVendorTransSales()
                            rv += SendVendorTransCredits()
                            rv += SendVendorTransPartsReturn()
                        End If
                    End If
                    If rv = 0 Then
                        sendCheckSum()
                        RaiseEvent StatusChanged("After Check Sum", False)
                    End If

                End If
            Finally
                ' conn can be Nothing when building the connection threw on the first call.
                If Not conn Is Nothing Then conn.Close()
                RaiseEvent StatusChanged("Extract Complete", False)
            End Try

        End Sub
        Private Sub SetMiscSettings(ByVal key As String, ByVal value As String)


            ' Both updates share one transaction; if either throws, the transaction is disposed
            ' without Commit and both are rolled back.
            Using trans As SqlTransaction = conn.BeginTransaction
                ' The command must be given the transaction because SqlClient rejects commands on
                ' a connection with a pending local transaction.
                Using cmd As New SqlCommand("UPDATE miscdict SET keyvalue = @keyValue WHERE [key] = @key", conn, trans)
                    RaiseEvent StatusChanged(String.Format("Setting {0} To: {1}", key, value), False)
                    cmd.Parameters.AddWithValue("@keyValue", value)
                    cmd.Parameters.AddWithValue("@key", key)
                    ' A missing key updates 0 rows and adds nothing, and the reported count shows
                    ' that.
                    Dim rc As Integer = cmd.ExecuteNonQuery
                    RaiseEvent StatusChanged(String.Format("Rows Changed: {0} ", rc), False)
                End Using
                Using cacheTimer As New SqlCommand("UPDATE miscdict SET keyvalue = @keyValue WHERE [key] = 'int_CacheTime'", conn, trans)
                    ' Timer is the seconds since midnight, written in the current culture's format
                    ' on the same transaction as the setting change.
                    cacheTimer.Parameters.AddWithValue("@keyValue", CStr(Timer))
                    cacheTimer.ExecuteNonQuery()
                End Using
                trans.Commit()
            End Using

        End Sub
        Private Function SendClientSettings() As ClientUploadSettings


            Dim cs As clsSendableClientSettings
            Dim rv As ClientUploadSettings

            RaiseEvent StatusChanged("Sending Client Settings", False)
            ' Shares the open connection and the endpoint taken from settings at construction.
            cs = New clsSendableClientSettings(_clientID, conn, _EndPointAddress)
            rv = cs.Process

            Return rv


        End Function
        Private Function CleanUp(ByVal isVendor As Boolean) As Integer

            Dim cu As clsSendableCleanUp
            Dim rv As Integer

            RaiseEvent StatusChanged("Starting Clean Up Extract", False)
            ' The factory chooses the clean-up variant from the vendor-transaction flag.
            cu = clsSendableCleanUpFactory.GetSendableCleanUp(isVendor, _clientID, conn, _EndPointAddress)
            rv = cu.Process

            Return rv


        End Function
        Private Function SendCustomers() As Integer

            RaiseEvent StatusChanged("Starting Customer Extract", False)

            Return UploadGeneric(New clsSendableCustomer)


        End Function
        Private Function SendVehicles() As Integer

            RaiseEvent StatusChanged("Starting Vehicle Extract", False)

            Return UploadGeneric(New clsSendableVehicle)


        End Function
        Private Function SendVendorTransPurch() As Integer

            RaiseEvent StatusChanged("Starting Vendor Transaction Purchase Extract", False)

            Return UploadGeneric(New clsSendableVendorTransPurch)

        End Function
        Private Function SendVendors() As Integer

            RaiseEvent StatusChanged("Starting Vendor Directory Extract", False)

            Return UploadGeneric(New clsSendableVendorDirectory)

        End Function
        Private Function SendVendorTransSales() As Integer

            RaiseEvent StatusChanged("Starting Vendor Transaction Sales Extract", False)

            Return UploadGeneric(New clsSendableVendorTransSales)


        End Function
        Private Function SendVendorTransCredits() As Integer

            RaiseEvent StatusChanged("Starting Vendor Transaction Credits Extract", False)

            Return UploadGeneric(New clsSendableVendorTransSalesCredits)


        End Function
        Private Function SendVendorTransPartsReturn() As Integer

            RaiseEvent StatusChanged("Starting Vendor Transaction Parts Return", False)

            Return UploadGeneric(New clsSendableVendorTransPartsReturn)

        End Function
        Private Function SendGL() As Integer

            RaiseEvent StatusChanged("Starting GL Extract", False)

            Return UploadGeneric(New clsSendableGL)


        End Function
        Private Function SendRepairOrders() As Integer

            RaiseEvent StatusChanged("Starting RO Extract", False)

            ' Only the repair-order extract is handed the shared connection directly.
            Return UploadGeneric(New clsSendableRepairOrder(conn))

        End Function
        Private Sub sendCheckSum()

            Dim csum As clsSendableCheckSum

            RaiseEvent StatusChanged("Starting Checksum Extract", False)

            csum = New clsSendableCheckSum(_clientID, conn, _EndPointAddress)
            csum.process()

        End Sub
        Private Function UploadGeneric(ByVal SourceObj As clsSendableBase) As Integer

            ' The reader stays open through the send and the LNFlag inserts below, which depends
            ' on the MARS option set in Send.
            Dim cmd As New SqlCommand(SourceObj.ReaderSQL, conn)
            Dim dr As SqlDataReader
            Dim flagSQL As SqlCommand
            Dim id As Long

            Using cmd

                dr = cmd.ExecuteReader

                Try
                    If Not dr.HasRows Then
                        RaiseEvent StatusChanged("No Rows", False)
                        ' Returning inside Try still runs Finally, so the reader closes and
                        ' SourceObj is disposed even when nothing is sent.
                        Return 0
                    End If

                    ' A new client is created for each step and disposed when the step ends.
                    Using wcfClient As AIUploadClient = AIUploadClientFactory.GetUploadClient(_EndPointAddress)

                        If SourceObj.Send(wcfClient, dr, _clientID) Then

                            flagSQL = New SqlCommand("INSERT INTO LNFlag (ID, Type, Status) Values (@ID, @Type, 'True')", conn)
                            ' Parameters are cleared after each insert so the next AddWithValue
                            ' does not add duplicate names; each ID is inserted with Status 'True'
                            ' under the object's TransType.
                            For Each id In SourceObj.IDs
                                flagSQL.Parameters.AddWithValue("@ID", id)
                                flagSQL.Parameters.AddWithValue("@Type", SourceObj.TransType)
                                flagSQL.ExecuteNonQuery()
                                flagSQL.Parameters.Clear()
                            Next

                            ' UBound of a zero-based array is its length minus one, so IDs 0 to 4
                            ' report "5 items sent".
                            RaiseEvent StatusChanged(UBound(SourceObj.IDs) + 1 & " items sent", False)

                        Else

                            ' Throwing here skips the LNFlag inserts and propagates out of Send.
                            Throw New Exception("Send Returned False")

                        End If

                    End Using

                    Return 1
                Finally
                    If Not dr Is Nothing Then dr.Close()
                    ' SourceObj is disposed here, so each sendable object serves a single upload.
                    If Not SourceObj Is Nothing Then SourceObj.Dispose()
                End Try

            End Using
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean = False ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then

                    Try
                        ' When Send never ran, conn is Nothing, and the empty Catch absorbs the
                        ' resulting NullReferenceException.
                        conn.Close()
                        conn.Dispose()
                    Catch ex As Exception

                    End Try

                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
