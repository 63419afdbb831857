' Chooses the cleanup variant: clsSendableCleanUpVendor, whose query adds invoiced work orders,
' when isVendor is True, otherwise the base clsSendableCleanUp.
Imports System.Data.SqlClient

Friend Class clsSendableCleanUpFactory

    Public Shared Function GetSendableCleanUp(ByVal isVendor As Boolean, ByVal clientID As Long, ByVal conn As SqlConnection, ByVal EndPointAddress As String) As clsSendableCleanUp
        If isVendor Then
            Return New clsSendableCleanUpVendor(clientID, conn, EndPointAddress)
        End If
        Return New clsSendableCleanUp(clientID, conn, EndPointAddress)

    End Function

End Class
