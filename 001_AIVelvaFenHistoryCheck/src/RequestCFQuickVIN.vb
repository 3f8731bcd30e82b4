''' <summary>
''' The quick VIN lookup whose reply ResponseCFQuickVIN decodes.
''' </summary>
Public Class RequestCFQuickVIN
    Inherits RequestCFBase

    Private _vin As String

    Sub New(ByVal URL As String, ByVal VIN As String)
        MyBase.New(URL)
        _vin = VIN
    End Sub

    Public Overrides ReadOnly Property Body() As String
        Get
            ' Body is built each time it is read, so it carries the LocationID and ProductDataID
            ' set after construction; embedded expressions escape them as XML text.
            Return (<quick-vin-request>
                        <location-id><%= LocationID %></location-id>
                        <product-data-id><%= ProductDataID %></product-data-id>
                        <vin><%= _vin %></vin>
                    </quick-vin-request>).ToString
        End Get
    End Property
End Class
