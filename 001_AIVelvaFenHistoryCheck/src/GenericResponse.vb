''' <summary>
''' The status code and raw body of a reply, as HTTPXMLClient read them.
''' </summary>
Public Class GenericResponse
    Implements IResponse

    Public Property ResponseCode() As Integer Implements IResponse.ResponseCode
    Public Property Response() As String Implements IResponse.Response

    Sub New()

    End Sub

    Sub New(ByVal ResponseCode As Integer, ByVal Response As String)
        Me.ResponseCode = ResponseCode
        Me.Response = Response
    End Sub
End Class
