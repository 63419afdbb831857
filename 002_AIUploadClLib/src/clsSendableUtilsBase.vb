''' <summary>
''' Stores the client id, connection and endpoint address passed at construction, and lets derived
''' classes delete the LNFlag row for an id and transaction type on that connection.
''' </summary>
Friend MustInherit Class clsSendableUtilsBase

    Friend _clientID As Long
    Friend conn As SqlClient.SqlConnection
    Friend _EndPointAddress As String

    Protected Sub RemoveRow(ByVal id As Long, ByVal Type As clsSendableBase.eTransType)

        Using cmd As New SqlClient.SqlCommand("DELETE FROM lnflag WHERE id = @ID and Type = @Type", conn)
            cmd.Parameters.AddWithValue("@ID", id)
            ' The type goes in as its integer, the same form the sendable queries use in their
            ' LNFlag joins.
            cmd.Parameters.AddWithValue("@Type", CInt(Type))
            cmd.ExecuteNonQuery()
        End Using


    End Sub



    Public Sub New(ByVal ClientID As Long, ByVal connection As SqlClient.SqlConnection, ByVal EndPointAddress As String)
        _clientID = ClientID
        conn = connection

        _EndPointAddress = EndPointAddress
    End Sub
End Class
