''' <summary>
''' Value structures with public string fields for location details, for the vehicle entries that
''' the quick VIN decoder builds one per trim, and for partner system data.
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

''' <summary>
''' One vehicle entry per trim of a quick VIN reply.
''' </summary>
Public Structure VehicleInfo
    Public Year As String
    Public Make As String
    Public Model As String
    Public Submodel As String
    Public Body As String
    ''' <summary>
    ''' Filled as the engine information and the legacy engine designation joined by a space.
    ''' </summary>
    Public Engine As String
    Public Transmission As String
    Public AC As String
    Public AAIAID As String
    ''' <summary>
    ''' This field and the ones after it hold reply-wide values, shared by every entry decoded from
    ''' the same reply.
    ''' </summary>
    Public VIN As String
    Public AcesIdUS As String
    Public AcesIdCan As String
    Public ACESID As String
    Public NonoemType As String
    Public AcesLiters As String
End Structure

Public Structure PartnerInfo
    Public ManagmentSystem As String
End Structure
