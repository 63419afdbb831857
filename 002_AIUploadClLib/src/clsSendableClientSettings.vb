' Gathers client settings from the database, posts them to the upload service and returns the
' service's ClientUploadSettings. Process reads the first globalvars row and closes that reader.
' It then adds the encrypted credentials from GetAllDataSettings and the flag from carfaxEnabled,
' each run as its own command on conn. Send then makes a single service call.
Imports AIUploadSec
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC
Imports System.Data.SqlClient

Friend Class clsSendableClientSettings
    Inherits clsSendableUtilsBase

    Public Sub New(ByVal ClientID As Int64, ByVal connection As SqlConnection, ByVal EndPointAddress As String)
        MyBase.New(ClientID, connection, EndPointAddress)

    End Sub

    Private Function Send(ByVal oClSet As ClientInfoSettings) As ClientUploadSettings
        Using client As AIUploadClient = AIUploadClientFactory.GetUploadClient(_EndPointAddress)
            Return client.SendClientSettings(_clientID, oClSet, New Renranor.DallanorNET.AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds()))
        End Using
    End Function

    Public Function Process() As Renranor.DallanorNET.AIUploadSVC.ClientUploadSettings
        Dim sql As String = "select WOreg, COMPtx1name, COMPtx2name, WOlabrate FROM globalvars"
        Using cmd As New SqlCommand(sql, conn)
            Dim dr As SqlDataReader = cmd.ExecuteReader()

            Try
                ' With no globalvars row nothing is sent, and the function ends without an
                ' explicit Return, giving Nothing.
                If dr.HasRows = True Then
                    dr.Read()
                    Dim oClInfoSett As New ClientInfoSettings
                    oClInfoSett.RegNumber = Nx(dr, 0)
                    oClInfoSett.Tax1Name = Nx(dr, 1)
                    oClInfoSett.Tax2Name = Nx(dr, 2)
                    oClInfoSett.LabRate = Nx(Of Double)(dr, 3)
                    ' Closed here so no reader stays open on conn while the two helpers run their
                    ' commands; the second Close in Finally then has nothing to do.
                    dr.Close()

                    oClInfoSett.AllData = GetAllDataSettings()
                    oClInfoSett.CarFAXSet = carfaxEnabled()

                    Return Send(oClInfoSett)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                dr.Close()
            End Try
        End Using
    End Function

    Private Function carfaxEnabled() As Boolean
        Dim sql As String = "select keyvalue FROM miscdict WHERE [key] = 'cf_Enabled'"
        Using cmd As New SqlCommand(sql, conn)
            ' Convert.ToString turns a missing row or NULL into an empty string, so those cases,
            ' like any value other than "true" in any letter case, give False.
            Dim keyValue As String = Convert.ToString(cmd.ExecuteScalar)

            Return keyValue.ToUpper.Equals("TRUE")
        End Using

    End Function

    Private Function GetAllDataSettings() As ClientInfoSettingsAllDataSettings
        Dim sql As String = "select IUsr, IPswd FROM OnlineInterface WHERE IIUseit = 1 AND IName='ALLDATA'"
        Dim sec As clsSec

        sec = New clsSec("<ALLDATA_ENCRYPTION_KEY>")

        Using cmd As New SqlCommand(sql, conn)
            Dim dr As SqlDataReader = cmd.ExecuteReader()

            Try
                Dim oAllDataSet As New ClientInfoSettingsAllDataSettings With {.UserID = "", .Password = ""}

                ' Only the first matching row is used; with none, both fields stay empty.
                dr.Read()
                If dr.HasRows = True Then
                    oAllDataSet.UserID = Nx(dr, 0)
                    oAllDataSet.Password = Nx(dr, 1)
                End If

                ' Both values must be non-empty to be encrypted and sent; if either is empty, both
                ' are cleared.
                If oAllDataSet.UserID.Length > 0 And oAllDataSet.Password.Length > 0 Then
                    oAllDataSet.UserID = sec.EncryptData(oAllDataSet.UserID)
                    oAllDataSet.Password = sec.EncryptData(oAllDataSet.Password)
                Else
                    oAllDataSet.UserID = ""
                    oAllDataSet.Password = ""
                End If

                Return oAllDataSet
            Catch ex As Exception
                Throw ex
            Finally
                dr.Close()
            End Try


        End Using
    End Function

End Class
