Imports System.Drawing

Namespace Messages

    ''' <summary>A part or labour line of a catalogue export, a stock check or an order.</summary>
    Public Class Part
        ''' <summary>
        ''' Quantity, Price and Hours are Decimal; IsLabour tells export which list a line goes to,
        ''' since parts and labour share this one class.
        ''' </summary>
        Public Property PartNumber As String
        Public Property Description As String
        Public Property Quantity As Decimal
        Public Property Price As Decimal
        Public Property IsLabour As Boolean
        Public Property Hours As Decimal
    End Class

    ''' <summary>
    ''' HUBView.ShowStock matches these to grid lines by PartNumber alone.
    ''' </summary>
    Public Class StockLine
        Public Property PartNumber As String
        Public Property QuantityAvailable As Decimal
    End Class

    Public Class ShowCatalogRequest
        ''' <summary>
        ''' The COM-side Vehicle type is held as it is, with no copy into a type of this namespace.
        ''' </summary>
        Public Property Vehicle As AIOICOM_REF.Vehicle
        Public Property CatalogSize As Size
        Public Property CatalogCaption As String

        ''' <summary>
        ''' Leaves Vehicle as Nothing; the other constructor sets it.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal vehicle As AIOICOM_REF.Vehicle)
            Me.Vehicle = vehicle
        End Sub
    End Class

    Public Class StockCheckRequest
        Public Property Vehicle As AIOICOM_REF.Vehicle
        Public Property ShopInfo As AIOICOM_REF.ShopInfo
        ''' <summary>
        ''' Lines starts as an empty list, so a request with no lines still enumerates.
        ''' </summary>
        Public Property Lines As New List(Of Part)
    End Class

    Public Class StockCheckResponse
        Public Property Lines As New List(Of StockLine)
    End Class

    ''' <summary>
    ''' Unlike the COM PlaceOrderRequest, this one carries DeliveryMethod and Part lines rather than
    ''' OrderLine.
    ''' </summary>
    Public Class PlaceOrderRequest
        Public Property Vehicle As AIOICOM_REF.Vehicle
        Public Property ShopInfo As AIOICOM_REF.ShopInfo
        Public Property DeliveryMethod As String
        Public Property Lines As New List(Of Part)
    End Class

    Public Class PlaceOrderResponse
        Public Property OrderNumber As String
        Public Property Message As String
    End Class

    ''' <summary>
    ''' HUBViewController picks its status prefix from IsValid and appends Message.
    ''' </summary>
    Public Class ValidateOrderResponse
        Public Property IsValid As Boolean
        Public Property Message As String
    End Class

End Namespace

Namespace Events

    Public Class ExportEventArgs
        Inherits EventArgs
        Public ReadOnly Property Cart As List(Of Messages.Part)

        Public Sub New(ByVal cart As List(Of Messages.Part))
            ' Stores the list reference passed to OnExport, so handlers see that same list object.
            Me.Cart = cart
        End Sub
    End Class

    Public Class SettingsChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Settings As IntegrationSettings

        Public Sub New(ByVal settings As IntegrationSettings)
            ' Holds the dictionary given to OnSettingsChanged.
            Me.Settings = settings
        End Sub
    End Class

End Namespace
