' Builds WCF upload clients, either for a caller-supplied address with the named
' CustomBinding_IAIUpload endpoint configuration, or with the default configuration.
Imports System.ServiceModel
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC

Class AIUploadClientFactory

    Shared Function GetUploadClient(Address As String) As AIUploadClient

        Dim RetVal As AIUploadClient

        Dim ep = New EndpointAddress(New Uri(Address))

        RetVal = New AIUploadClient("CustomBinding_IAIUpload", ep)


        Return RetVal

    End Function
    Shared Function GetUploadClient() As AIUploadClient

        Return New AIUploadClient

    End Function


End Class
