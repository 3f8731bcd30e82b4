''' <summary>
''' A reply whose raw XML the caller decodes with Decode; the subclass reads the document in
''' decodeMessage.
''' </summary>
Public MustInherit Class ResponseCFBase
    Inherits GenericResponse

    Protected _errorList As New List(Of String)
    Protected _message As String

    Sub New(ByVal ResponseCode As Integer, ByVal ResponseBody As String)
        MyBase.New(ResponseCode, ResponseBody)
    End Sub

    Sub New()

    End Sub

    ''' <summary>
    ''' Each call adds to what earlier calls stored.
    ''' </summary>
    Public Sub Decode()
        decodeMessage(XDocument.Parse(Response))
    End Sub

    Protected MustOverride Sub decodeMessage(ByVal xml As XDocument)

    Public ReadOnly Property ErrorList() As List(Of String)
        Get
            Return _errorList.ToList
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property
End Class
