Imports AIUploadClLib.Renranor.DallanorNET.Client

''' <summary>
''' Calls the upload library as the shop program does: one Send, each status printed.
''' AIUploadExample.exe ClientID Tel DaysFreq ConnStr UploadEndPoint
''' </summary>
Module Program

    Function Main(args() As String) As Integer
        If args.Length < 5 Then
            Console.WriteLine("usage: AIUploadExample.exe <ClientID> <Tel> <DaysFreq> <ConnStr> <UploadEndPoint>")
            Return 2
        End If
        Dim settings As New clsSettings
        settings("ClientID") = CLng(args(0))
        settings("Tel") = args(1)
        settings("DaysFreq") = CInt(args(2))
        settings("ConnStr") = args(3)
        settings("UploadEndPoint") = args(4)
        Using upload = New clsAIUploadClientLib
            AddHandler upload.StatusChanged, Sub(status, isException) Console.WriteLine(If(isException, "Error: ", "") & status)
            Try
                upload.Send()
            Catch ex As Exception
                Console.WriteLine("Send failed: " & ex.Message)
                Return 1
            End Try
        End Using
        Return 0
    End Function

End Module
