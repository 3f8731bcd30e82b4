''' <summary>
''' Stamps each request with the location and product IDs given at construction and posts it through
''' an HTTPXMLClient. It then copies the reply's status code and text into a new T.
''' </summary>
Public Class VelvaFenHistoryCheck(Of T As {GenericResponse, New})
    Private _postClient As IWebRequest
    Private _locationID, _productDataID As String
    Public Function Post(ByVal Request As RequestCFBase) As T
        Request.LocationID = _locationID
        Request.ProductDataID = _productDataID
        Dim reply As IResponse = _postClient.Post(Request)
        Dim toReturn As New T
        toReturn.Response = reply.Response
        toReturn.ResponseCode = reply.ResponseCode
        Return toReturn
    End Function

    Sub New(ByVal LocationID As String, ByVal ProductDataID As String)
        _locationID = LocationID
        _productDataID = ProductDataID
        _postClient = New HTTPXMLClient()
    End Sub
End Class
