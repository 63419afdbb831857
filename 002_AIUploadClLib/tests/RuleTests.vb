Imports System.ServiceModel
Imports AIUploadClLib.Renranor.DallanorNET.Client
Imports Xunit

''' <summary>The rules the upload jobs rest on.</summary>
<Collection("Upload")>
Public Class RuleTests

    <Fact>
    Public Sub AnUnsupportedCustomerStopsAfterTheSettingsAreStored()
        ' Supported false ends the Send once the settings are stored, even with upload enabled.
        Using shop As New Shop("Supported=""false"" UploadEnabled=""true"" DisplayBrowser=""true""")
            shop.Send()
            Assert.Contains("Customer Unsupported", shop.Statuses)
            Assert.Equal({"True"}, shop.Query("SELECT keyvalue FROM miscdict WHERE [key] = 'ln_ShowBrowser'"))
            Assert.Empty(shop.HeldIDs(3))
        End Using
    End Sub

    <Fact>
    Public Sub EachSendTakesOneBatchOfTheFirstStageThatHasRows()
        Using shop As New Shop
            ' Adds repair rows 2 to 26 to the one already present.
            For roid = 2 To 26
                shop.Query("INSERT INTO wo (roid, vehid, cusid, estid, woid, invoiceid, credid, tstamp, purged) VALUES (@p0, 1, 1, @p0, 0, 0, 0, 0, 0)", roid)
            Next
            shop.Send(3)
            ' The next Send only finishes this stage, reaching 26 held; the later stages wait for
            ' it.
            Assert.Equal(25, shop.Held(2).Count)
            shop.Send()
            Assert.Equal(26, shop.Held(2).Count)
            ' Type 7 starts only on the Send after type 2 has no rows left, and type 8 only on the
            ' Send after that.
            Assert.Empty(shop.HeldIDs(7))
            shop.Send()
            Assert.Equal({1L}, shop.HeldIDs(7))
            Assert.Empty(shop.HeldIDs(8))
            shop.Send()
            Assert.Equal({1L}, shop.HeldIDs(8))
            Assert.Empty(shop.HeldIDs(1))
        End Using
    End Sub

    <Fact>
    Public Sub ABatchTheServiceAnswersFalseThrowsAndIsNotFlagged()
        Using shop As New Shop
            ' Client settings changed as the customer stage starts make that batch's call answer
            ' False.
            shop.OnStatus = Sub(status) If status = "Starting Customer Extract" Then shop.Clients("Supported=""true"" UploadEnabled=""false""")
            Dim ex = Assert.Throws(Of Exception)(Sub() shop.Send())
            Assert.Equal("Send Returned False", ex.Message)
            ' A refused batch leaves nothing flagged locally and nothing held.
            Assert.Empty(shop.Flags(3))
            Assert.Empty(shop.HeldIDs(3))
        End Using
    End Sub

    <Fact>
    Public Sub ARepairOrderWhosePartLinesCrossTheBatchLimitIsSentWhole()
        Using shop As New Shop
            shop.Query("INSERT INTO wo (roid, vehid, cusid, estid, woid, invoiceid, credid, tstamp, purged) VALUES (2, 1, 1, 0, 12, 22, 0, 32, 0)")
            ' 500 part lines on one repair order, each with a matching invwotrans row.
            For line = 1 To 500
                shop.Query("INSERT INTO woparts (woid, invoiceid, qty, description, partsea, invinvid, invhitemid, linenum) VALUES (12, 22, 1, 'Brake pads', 80, 1, @p0, @p1)", 600 + line, line)
                shop.Query("INSERT INTO invwotrans VALUES (@p0, 12, 1, 40, 10, 1, 1, 5)", 600 + line)
            Next
            shop.Send(6)
            ' All 500 lines arrive in one held entry for both types rather than being split across
            ' batches.
            Assert.Equal(500, shop.Held(0)(2).Count)
            Assert.Equal(500, shop.Held(9)(2).Count)
        End Using
    End Sub

    <Fact>
    Public Sub CleanUpRemovesFlagsOnlyAfterTheServiceTookThem()
        Using shop As New Shop
            shop.Send(3)
            shop.Query("DELETE FROM customer WHERE cusid = 2")
            ' A different telephone set as the clean-up stage starts makes the service answer with
            ' a fault.
            shop.OnStatus = Sub(status) If status = "Starting Clean Up Extract" Then shop.Clients(Shop.AllOn, tel:="555-0000")
            Assert.ThrowsAny(Of FaultException)(Sub() shop.Send())
            ' The flags stay, because they are removed only once the service has taken the
            ' deletion.
            Assert.Equal({1L, 2L}, shop.Flags(3))
            Assert.Equal({1L, 2L}, shop.HeldIDs(3))
            shop.OnStatus = Nothing
            shop.Clients(Shop.AllOn)
            ' With the original credentials back, the next Send finishes the clean-up on both
            ' sides.
            shop.Send()
            Assert.Equal({1L}, shop.Flags(3))
            Assert.Equal({1L}, shop.HeldIDs(3))
        End Using
    End Sub

    <Fact>
    Public Sub TheCheckSumPassWaitsDaysFreqDaysAndMinusOneTurnsItOff()
        ' With daysFreq 7 the check-sum pass waits seven days after its last run.
        Using shop As New Shop(daysFreq:=7)
            shop.Send(6)
            shop.Query("UPDATE customer SET tstamp = 99 WHERE cusid = 1")
            ' A stamp of 6 does not reach the seven days, so nothing is unflagged.
            shop.CheckSumStamp(6)
            shop.Send()
            Assert.Equal({1L, 2L}, shop.Flags(3))
            Dim settings As New clsSettings
            ' A DaysFreq of -1 keeps the pass off even though the stamp is 7.
            settings("DaysFreq") = -1
            shop.CheckSumStamp(7)
            shop.Send()
            Assert.Equal({1L, 2L}, shop.Flags(3))
            settings("DaysFreq") = 7
            shop.Send()
            ' Back at 7 days with the stamp at 7, the pass runs and unflags record 1.
            Assert.Equal({2L}, shop.Flags(3))
            ' After running, the pass stores today's short date as the CHKSUM setting read here
            ' with GetSetting.
            Assert.Equal(Now.ToShortDateString, GetSetting("LANKARNET", "Settings", "CHKSUM", ""))
        End Using
    End Sub

End Class
