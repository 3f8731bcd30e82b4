' Turns a quick VIN XML reply into error strings, a message and a list of vehicles, then exposes
' the vehicles with duplicates removed. decodeMessage fills the base class's _errorList and
' _message and the private _vehInfo list. Vehicles filters that list through vehCompare on every
' read. Values that apply to the whole reply, such as the VIN and the ACES fields, are repeated on
' each vehicle.
Imports AIVelvaFenHistoryCheck.Extensions.XML

Public Class ResponseCFQuickVIN
    Inherits ResponseCFBase
    Private _vehInfo As New List(Of VehicleInfo)
    Sub New(ByVal ResponseCode As Integer, ByVal ResponseBody As String)
        MyBase.New(ResponseCode, ResponseBody)

    End Sub

    Sub New()

    End Sub


    Public ReadOnly Property Vehicles() As List(Of VehicleInfo)
        Get
            ' Builds a new list on each read, and Distinct keeps the first of each equal group in
            ' order. Two trims that differ only in AAIAID or the ACES IDs therefore come back as
            ' one vehicle.
            Return _vehInfo.Distinct(New vehCompare).ToList
        End Get
    End Property
    Protected Overrides Sub decodeMessage(ByVal xml As System.Xml.Linq.XDocument)
        ' Each errors element adds one entry, so a code attribute of 12 with the text Bad VIN
        ' becomes "12 - Bad VIN".
        For Each item In (From err In xml.Descendants("errors") Select code = err.Attribute("code").SafeValue, message = err.SafeValue)
            Me._errorList.Add(String.Format("{0} - {1}", item.code, item.message))
        Next

        _message = xml.Descendants("message").FirstOrDefault().SafeValue()

        ' Adds one VehicleInfo per trim element. Engine joins the engine information and the
        ' legacy engine designation with a space. NonoemType takes the last nonoem-type element,
        ' while the other reply-wide fields take the first. ACESID stays empty when the first
        ' aces-detail has an empty value.
        For Each item In (From h In xml.Descendants("trim") Select New VehicleInfo() With {.Year = h.Element("base-year-model").SafeValue, _
                                                                 .Make = h.Element("base-make-name").SafeValue, _
                                                                 .Model = h.Element("base-series-name").SafeValue, _
                                                                 .Submodel = h.Attribute("submodel").SafeValue, _
                                                                 .Body = h.Element("oem-full-body-style").SafeValue, _
                                                                 .Engine = String.Format("{0} {1}", h.Element("oem-engine-information").SafeValue, h.Element("aaia-legacy-engdesg").SafeValue), _
                                                                 .Transmission = h.Element("oem-transmission").SafeValue, _
                                                                 .AC = h.Element("oem-air-conditioning").SafeValue, _
                                                                 .AAIAID = h.Element("aaia-legacy-code-id").SafeValue, _
                                                                 .VIN = xml.Descendants("vin-info").FirstOrDefault.Element("vin").SafeValue, _
                                                                 .AcesIdUS = xml.Descendants("aces-aaia-usa-region").FirstOrDefault.SafeValue, _
                                                                 .AcesIdCan = xml.Descendants("aces-aaia-canada-region").FirstOrDefault.SafeValue, _
                                                                 .ACESID = If(xml.Descendants("aces-detail").FirstOrDefault.SafeValue = "", "", xml.Descendants("aces-detail").FirstOrDefault.Element("aces-vehicle-id").SafeValue), _
                                                                 .NonoemType = xml.Descendants("nonoem-type").LastOrDefault.SafeValue, _
                                                                 .AcesLiters = xml.Descendants("aces-liters").FirstOrDefault.SafeValue})
            Me._vehInfo.Add(item)
        Next
    End Sub

End Class


''' <summary>
''' Decides which vehicles Vehicles treats as duplicates.
''' </summary>
Class vehCompare
    Implements System.Collections.Generic.IEqualityComparer(Of VehicleInfo)

    Public Overloads Function Equals(ByVal x As VehicleInfo, ByVal y As VehicleInfo) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of VehicleInfo).Equals
        ' Compares eleven fields and ignores AAIAID, AcesIdUS, AcesIdCan and ACESID. When any
        ' field differs, the function ends without a Return and yields False, the Boolean default.
        If x.AC = y.AC And _
        x.Body = y.Body And _
        x.Engine = y.Engine And _
        x.Make = y.Make And _
        x.Model = y.Model And _
        x.Submodel = y.Submodel And _
        x.VIN = y.VIN And _
        x.Year = y.Year And _
        x.Transmission = y.Transmission And _
        x.NonoemType = y.NonoemType And _
        x.AcesLiters = y.AcesLiters Then
            Return True
        End If
    End Function

    Public Overloads Function GetHashCode(ByVal obj As VehicleInfo) As Integer Implements System.Collections.Generic.IEqualityComparer(Of VehicleInfo).GetHashCode
        ' A constant hash puts every vehicle in one bucket, so Distinct checks each item with
        ' Equals against every kept item.
        Return 1
    End Function
End Class
