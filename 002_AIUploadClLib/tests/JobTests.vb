Imports Xunit

''' <summary>Each upload job once, through clsAIUploadClientLib.Send against both stand-ins.</summary>
<Collection("Upload")>
Public Class JobTests

    <Fact>
    Public Sub ClientSettingsAreSentAndShowBrowserIsStored()
        ' With UploadEnabled false the Send ends after the client settings, so nothing of type 3
        ' is held below.
        Using shop As New Shop("Supported=""true"" UploadEnabled=""false"" DisplayBrowser=""true""")
            shop.Send()
            Assert.Equal("REG-7", shop.Field(shop.Info, "RegNumber"))
            Assert.Equal(80D, shop.Field(shop.Info, "LabRate"))
            Assert.True(shop.Field(shop.Info, "CarFAXSet"))
            Dim user As String = shop.Field(shop.Field(shop.Info, "AllData"), "UserID")
            Assert.NotEqual("", user)
            Assert.NotEqual("shopuser", user)
            ' DisplayBrowser="true" is kept as the text True under ln_ShowBrowser.
            Assert.Equal({"True"}, shop.Query("SELECT keyvalue FROM miscdict WHERE [key] = 'ln_ShowBrowser'"))
            Assert.NotEqual({"0"}, shop.Query("SELECT keyvalue FROM miscdict WHERE [key] = 'int_CacheTime'"))
            Assert.Contains("Upload Disabled", shop.Statuses)
            Assert.Empty(shop.HeldIDs(3))
        End Using
    End Sub

    <Fact>
    Public Sub CustomersVehiclesAndRepairOrdersAreUploadedAndFlagged()
        Using shop As New Shop
            shop.Send(3)
            ' Held ids and local flags must agree, type by type.
            Assert.Equal({1L, 2L}, shop.HeldIDs(3))
            Assert.Equal({1L, 2L}, shop.Flags(3))
            Assert.Equal({1L, 2L}, shop.HeldIDs(4))
            Assert.Equal({1L, 2L}, shop.Flags(4))
            Dim ro = shop.Held(2)(1)
            ' This held entry carries a header, two detail rows and a payment, in that order.
            Assert.Equal({"ROHeader", "RODetail", "RODetail", "ROPayment"}, ro.Select(Function(r) r.GetType.Name))
            Assert.Equal({1L}, shop.Flags(2))
        End Using
    End Sub

    <Fact>
    Public Sub CleanUpSendsDeletedRecordsAndRemovesTheirFlags()
        Using shop As New Shop
            shop.Send(6)
            ' These rows are deleted locally after being flagged, which leaves them for the
            ' clean-up pass.
            shop.Query("DELETE FROM customer WHERE cusid = 2")
            shop.Query("DELETE FROM vehicle WHERE vehid = 2")
            shop.Query("DELETE FROM invwotrans WHERE woid = 11")
            shop.Statuses.Clear()
            shop.Send()
            ' The two deleted records count, so this Send ends with the clean-up.
            Assert.DoesNotContain("Starting GL Extract", shop.Statuses)
            ' Every type that lost a record drops it both from the held ids and from the local
            ' flags.
            Assert.Equal({1L}, shop.HeldIDs(3))
            Assert.Equal({1L}, shop.Flags(3))
            Assert.Equal({1L}, shop.HeldIDs(4))
            Assert.Equal({1L}, shop.Flags(4))
            Assert.Empty(shop.HeldIDs(0))
            Assert.Empty(shop.Flags(0))
        End Using
    End Sub

    <Fact>
    Public Sub GLPostingsOfExpenseAccountsAreUploaded()
        Using shop As New Shop
            shop.Send(4)
            Assert.Equal({1L}, shop.HeldIDs(7))
            Assert.Equal({1L}, shop.Flags(7))
        End Using
    End Sub

    <Fact>
    Public Sub VendorsThenTheirTransactionsAreUploaded()
        Using shop As New Shop
            shop.Send(6)
            ' The service holds record 1 of each of these five types, and each is flagged locally.
            For Each type In {8, 1, 0, 9, 10}
                Assert.Equal({1L}, shop.HeldIDs(type))
                Assert.Equal({1L}, shop.Flags(type))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TheCheckSumPassUnflagsAChangedRecordAndTheNextSendUploadsItAgain()
        ' A daysFreq of 0 lets the check-sum pass run on each Send.
        Using shop As New Shop(daysFreq:=0)
            shop.Send(6)
            ' The changed tstamp makes this record differ from the one the service holds.
            shop.Query("UPDATE customer SET tstamp = 99 WHERE cusid = 1")
            shop.Send()
            ' This Send only unflags record 1; the record is not sent again in the same Send.
            Assert.Equal({2L}, shop.Flags(3))
            Assert.Equal({1L, 2L}, shop.Flags(4))
            shop.Send()
            Assert.Equal({1L, 2L}, shop.Flags(3))
            ' The next Send uploads it again, now carrying TStamp 99.
            Assert.Equal(99L, shop.Field(shop.Held(3)(1)(0), "TStamp"))
        End Using
    End Sub

End Class
