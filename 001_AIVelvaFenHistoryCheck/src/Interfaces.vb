''' <summary>
''' Contracts for posting a URL and body and getting back a status code and reply text.
''' </summary>
Public Interface IRequest
    ReadOnly Property URL() As String
    ReadOnly Property Body() As String
End Interface

Public Interface IResponse
    Property ResponseCode() As Integer
    Property Response() As String
End Interface

Public Interface IWebRequest
    Function Post(ByVal Request As IRequest) As IResponse
End Interface
