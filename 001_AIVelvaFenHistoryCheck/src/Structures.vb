''' <summary>
''' As a structure it is copied on assignment, so editing a copy leaves the original unchanged.
''' </summary>
Public Structure LocationInfo
    Public Name As String
    Public Address As String
    Public City As String
    Public State As String
    Public Zip As String
    Public Phone As String
    Public URL As String
    Public BusinessContact As String
    Public TechnicalContact As String
    Public Email As String
End Structure

Public Structure PartnerInfo
    Public ManagmentSystem As String
End Structure
