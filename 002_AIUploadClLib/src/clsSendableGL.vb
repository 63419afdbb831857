' Uploads general-ledger postings on accounts whose FiveTypeName is 'E'. Each posting is joined to
' its chart-of-accounts row, and rows flagged under type 7 (the eGL value) are excluded. Send maps
' up to 1000 rows into service GL objects, skipping rowids already in _id, and sends them in one
' SendGL call. Afterwards _id holds this batch's rowids.
Imports System.Data
Imports AIUploadClLib.Renranor.DallanorNET

Friend Class clsSendableGL
  Inherits clsSendableBase

  Public Overrides Function ReaderSQL() As String
    Dim sql As String

    ' This query uses a fixed limit of 1000 instead of TopCount, and a literal flag type 7 instead
    ' of the _typeID value.
    sql = "SELECT TOP 1000 "
    sql += " GL.rowid as [Client_RowID], "
    sql += " transid, "
    sql += " srcmod as SrcMod, "
    ' The amount comes back as text with two decimals, so 12.5 becomes '12.50'. Send turns it back
    ' into a Decimal with CDec.
    sql += " format(amt, '0.00') As GLAMT, "
    sql += " transdate As TDate, "
    sql += " accountname, "
    sql += " CA.type, "
    sql += " CA.CHID, "
    sql += " CA.FiveTypeName, "
    sql += " CA.ParentID, "
    sql += " CA.SubLevel "
    sql += " FROM"
    sql += " (chartofaccountsglpostingtable as gl INNER JOIN chartofaccounts as ca ON gl.chid = ca.chid) "
    sql += " LEFT JOIN LNFlag as V ON (gl.rowid = V.id AND V.Type = 7) "
    sql += " WHERE FiveTypeName = 'E'  AND  (V.Status is Null) ORDER BY GL.ROWID"

    Return sql

  End Function

  Public Overrides Function Send(ByVal SenderObj As AIUploadSVC.AIUploadClient, ByVal oReader As IDataReader, ByVal ClientID As Long) As Boolean
    Dim cnt As Integer
    Dim glSend As New List(Of AIUploadSVC.GL)
    Dim pGL As AIUploadSVC.GL

    Try
      cnt = 0
      While oReader.Read()

        If _id IsNot Nothing AndAlso _id.Contains(oReader.GetInt32(0)) Then
          Continue While
        End If

        pGL = New AIUploadSVC.GL
        With pGL
          .RowID = Util.Nx(Of Integer)(oReader, 0)
          .TransactionID = Util.Nx(Of Integer)(oReader, 1)
          .SrcMod = Util.Nx(oReader, 2)
          .Amount = CDec(Util.Nx(oReader, 3))

          ' If the date fails to read or convert, TransDate is set to Nothing instead of the whole
          ' batch failing.
          Try
            .TransDate = Util.AsSQLDate(Util.Nx(Of DateTime)(oReader, 4)).ToString("MM/dd/yyyy")
          Catch ex As Exception
            .TransDate = Nothing
          End Try

          .AccountName = Util.Nx(oReader, 5)
          .AccountType = Util.Nx(oReader, 6)
          .CHID = Util.Nx(Of Integer)(oReader, 7)
          .FiveTypeName = Util.Nx(oReader, 8)
          .ParentID = Util.Nx(Of Integer)(oReader, 9)
          .SubLevel = Util.Nx(Of Integer)(oReader, 10)

        End With
        ' _id is rewritten from index 0 and sized to cnt+1, so it ends with only the rowids kept
        ' in this batch.
        ReDim Preserve _id(cnt)
        _id(cnt) = oReader.GetInt32(0)
        glSend.Add(pGL)
        cnt += 1

      End While
      Return SenderObj.SendGL(ClientID, glSend.ToArray, New AIUploadSVC.UID(AIUploadSec.clsCreds.GetCreds))
    Catch ex As Exception
      Throw ex
    Finally
      glSend.Clear()
    End Try
  End Function

  Sub New()
    _typeID = eTransType.eGL
  End Sub
End Class
