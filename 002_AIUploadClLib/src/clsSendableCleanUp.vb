' Finds lnflag rows of the customer and vehicle types whose record no longer exists, sends them to
' the upload service as CleanUp entries, then removes those flags and returns how many entries
' have a nonzero Type. Subclasses add rows by overriding getBaseSQL; Process fills its two
' placeholders and reads ID and Type by position.
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC

Friend Class clsSendableCleanUp
    Inherits clsSendableUtilsBase

    Public Sub New(ByVal ClientID As Int64, ByVal connection As System.Data.SqlClient.SqlConnection, ByVal EndPointAddress As String)
        MyBase.New(ClientID, connection, EndPointAddress)

    End Sub

    ''' <summary>
    ''' An override must keep {0} for the customer type, {1} for the vehicle type, and two int
    ''' columns, ID then Type, since Process formats the text and reads them with GetInt32.
    ''' </summary>
    Protected Overridable Function getBaseSQL() As String
        Return "select v.id, v.type FROM lnflag As V " & _
         " LEFT JOIN Customer As C ON C.Cusid = V.ID " & _
         " WHERE c.cusid is null AND  v.Type = {0} " & _
         " UNION ALL " & _
         " select v.id, v.type FROM lnflag As V " & _
         " LEFT JOIN Vehicle as VH " & _
         " ON vh.vehid = V.ID " & _
         " WHERE vh.vehid is null AND v.Type = {1}"
    End Function

    Public Function Process() As Integer
        Dim sql As String = getBaseSQL()

        sql = String.Format(sql, CType(clsSendableBase.eTransType.eCustomer, Int32).ToString, CType(clsSendableBase.eTransType.eVehicle, Int32).ToString)

        Using cmd As New SqlClient.SqlCommand(sql, conn)
            Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
            Try
                If dr.HasRows Then

                    Dim lstCount As New List(Of CleanUp)
                    Do While dr.Read
                        Dim tmp As New CleanUp
                        tmp.ID = dr.GetInt32(0)
                        tmp.Type = dr.GetInt32(1)
                        lstCount.Add(tmp)
                    Loop

                    ' Flags are removed only after the service accepts the list, so a failed send
                    ' keeps them for the next run.
                    ' SendDeleted clears the list it is given, so it gets a copy and lstCount keeps
                    ' the entries to count.
                    SendDeleted(lstCount.ToList)
                    ' Entries with Type 0, which the vendor subclass adds, are sent and removed
                    ' but not counted.
                    Return lstCount.Where(Function(f) f.Type <> 0).Count
                Else
                    Return 0
                End If


            Catch ex As Exception
                Throw ex
            Finally
                dr.Close()
            End Try

        End Using

    End Function

    Private Sub SendDeleted(ByVal lstClean As List(Of Renranor.DallanorNET.AIUploadSVC.CleanUp))

        ' A Nothing or empty list returns before any client is created, so nothing is sent or
        ' removed.
        If Not lstClean Is Nothing Then
            If lstClean.Count > 0 Then
                Using client As Renranor.DallanorNET.AIUploadSVC.AIUploadClient = AIUploadClientFactory.GetUploadClient(_EndPointAddress)
                    client.SendCleanUp(_clientID, lstClean.ToArray, New Renranor.DallanorNET.AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds()))

                    client.Close()
                    RemoveRows(lstClean)

                    lstClean.Clear()

                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each entry goes to the inherited RemoveRow with its own Type, so Type 0 entries are removed
    ''' under type 0.
    ''' </summary>
    Private Sub RemoveRows(ByVal lst As List(Of CleanUp))
        For Each ss In lst
            RemoveRow(ss.ID, ss.Type)

        Next

    End Sub

End Class
