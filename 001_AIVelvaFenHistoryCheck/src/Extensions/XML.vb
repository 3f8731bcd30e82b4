Namespace Extensions
    Public Module XML
        ''' <summary>
        ''' "" when the element is Nothing, so a missing element reads as empty.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function SafeValue(ByVal element As XElement) As String
            Return If(element Is Nothing, "", element.Value)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function SafeValue(ByVal attribute As XAttribute) As String
            Return If(attribute Is Nothing, "", attribute.Value)
        End Function
    End Module
End Namespace
