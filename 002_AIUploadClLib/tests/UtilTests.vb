Imports AIUploadClLib.Renranor.DallanorNET.Client
Imports Xunit

''' <summary>
''' xUnit never runs tests of the same collection in parallel, which matters because clsSettings
''' values are shared.
''' </summary>
<Collection("Upload")>
Public Class SettingsTests

    <Fact>
    Public Sub ValuesSetBeforeALaterConstructionOrADisposeAreKeptAndAnUnknownKeyThrows()
        ' Values set through one instance stay readable through the Shared GetValue after that
        ' instance is disposed and after a new one is constructed.
        Using s As New clsSettings
            s("ClientID") = 42
            s("DaysFreq") = -1
        End Using
        Dim again As New clsSettings
        Assert.Equal(42, clsSettings.GetValue("ClientID"))
        Assert.Equal(-1, clsSettings.GetValue("DaysFreq"))
        Assert.Throws(Of KeyNotFoundException)(Function() clsSettings.GetValue("NoSuchKey"))
        again.Dispose()
    End Sub

End Class
