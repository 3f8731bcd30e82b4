' Sends a request body to the request's URL as a UTF-8 text/xml POST, then wraps the numeric HTTP
' status code and the UTF-8 decoded reply text in a GenericResponse.
Imports System.Net, System.IO, System.Text

Class HTTPXMLClient
    Implements IWebRequest

    Public Function Post(ByVal Request As IRequest) As IResponse Implements IWebRequest.Post

        Dim byteSourceText As Byte() = System.Text.Encoding.UTF8.GetBytes(Request.Body)
        Dim myReq As System.Net.HttpWebRequest = TryCast(System.Net.WebRequest.Create(Request.URL), System.Net.HttpWebRequest)
        myReq.Method = "POST"
        ' ContentLength is the encoded byte count, not the string length, so a body with multibyte
        ' characters still declares its true size.
        myReq.ContentLength = byteSourceText.Length
        myReq.ContentType = "text/xml"
        Using newStream As Stream = myReq.GetRequestStream()
            newStream.Write(byteSourceText, 0, byteSourceText.Length)
        End Using


        Using httpResponse As System.Net.HttpWebResponse = TryCast(myReq.GetResponse(), System.Net.HttpWebResponse)

            Using streamReader As New StreamReader(httpResponse.GetResponseStream(), System.Text.Encoding.UTF8)
                Return New GenericResponse(CInt(httpResponse.StatusCode), streamReader.ReadToEnd())
            End Using

        End Using

    End Function


End Class
