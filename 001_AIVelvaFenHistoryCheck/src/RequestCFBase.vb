''' <summary>
''' LocationID and ProductDataID are set by VelvaFenHistoryCheck.Post before Body is read.
''' </summary>
Public MustInherit Class RequestCFBase
    Implements IRequest

    Private _url As String
    Public Property LocationID As String
    Public Property ProductDataID As String

    Sub New(ByVal URL As String)
        _url = URL
    End Sub

    Public ReadOnly Property URL() As String Implements IRequest.URL
        Get
            Return _url
        End Get
    End Property

    Public MustOverride ReadOnly Property Body() As String Implements IRequest.Body
End Class
