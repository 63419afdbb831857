' Base for the batch uploaders. Each subclass supplies a SELECT through ReaderSQL and turns the
' rows of that query into one service call in Send, recording the key of each row it packs in _id.
' Send reads columns by position, so it expects a reader built from its own class's ReaderSQL.
Imports System.Data
Imports AIUploadClLib.Renranor.DallanorNET

Friend MustInherit Class clsSendableBase
  Implements IDisposable

  ''' <summary>
  ''' This row limit is substituted into the customer and vehicle queries through String.Format.
  ''' </summary>
  Friend Const TopCount As Integer = 500
  Friend _typeID As eTransType
  Friend _id() As Long
  Public MustOverride Function ReaderSQL() As String
  Public MustOverride Function Send(ByVal SenderObj As AIUploadSVC.AIUploadClient, ByVal oReader As IDataReader, ByVal ClientID As Long) As Boolean
  ''' <summary>
  ''' These numeric values double as the LNFlag Type codes in the queries. For example, eCustomer is
  ''' 3, eVehicle is 4 and eGL is 7.
  ''' </summary>
  Enum eTransType
    eVendorTransSales = 0
    eVendorTransPurchases
    eRO
    eCustomer
    eVehicle
    eGL = 7
    eVendor
    eVendorTransCredits
    eVendorTransPartsReturn
  End Enum

  Public Overridable ReadOnly Property IDs() As Long()
    Get
      Return _id
    End Get
  End Property

  Public Overridable ReadOnly Property TransType() As eTransType
    Get
      Return _typeID
    End Get
  End Property

  Private disposedValue As Boolean = False        ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        Try
          If _id IsNot Nothing Then
            ' This zeroes the recorded keys rather than releasing the array. The disposedValue
            ' check makes any later Dispose call do nothing.
            Array.Clear(_id, 0, _id.Length)
          End If
        Catch ex As Exception

        End Try


      End If

    End If
    Me.disposedValue = True
  End Sub

#Region " IDisposable Support "
  ' This code added to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
