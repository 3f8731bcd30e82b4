Imports Xunit

Public Class QuickVINTests
    ''' <summary>
    ''' The stand-in server, started once on a free loopback port with its own data file.
    ''' </summary>
    Private Shared ReadOnly BaseUrl As String = StubServer.Start("--urls", "http://127.0.0.1:0").Urls.First()

    ''' <summary>
    ''' Decode adds to what earlier calls stored, so each reply here is decoded exactly once before
    ''' its lists are read.
    ''' </summary>
    Private Shared Function Decoded(ByVal reply As XElement) As ResponseCFQuickVIN
        Dim response As New ResponseCFQuickVIN(200, reply.ToString)
        response.Decode()
        Return response
    End Function

    ''' <summary>
    ''' Every trim shares year, make, model and engine, so tests vary only the submodel attribute
    ''' and the AAIA legacy code id.
    ''' </summary>
    Private Shared Function Trim(ByVal submodel As String, ByVal aaiaId As String) As XElement
        Return <trim submodel=<%= submodel %>>
                   <base-year-model>2018</base-year-model>
                   <base-make-name>Honda</base-make-name>
                   <base-series-name>Civic</base-series-name>
                   <oem-engine-information>2.0L</oem-engine-information>
                   <aaia-legacy-engdesg>L4</aaia-legacy-engdesg>
                   <aaia-legacy-code-id><%= aaiaId %></aaia-legacy-code-id>
               </trim>
    End Function

    <Fact>
    Public Sub DecodeReadsErrorsMessageAndSharedVehicleValues()
        Dim response = Decoded(<reply>
                                   <errors code="12">Invalid VIN</errors>
                                   <errors code="13">No trims</errors>
                                   <message>first</message>
                                   <message>second</message>
                                   <vin-info><vin>V1</vin></vin-info>
                                   <%= Trim("LX", "1") %>
                                   <aces-detail><aces-vehicle-id>77</aces-vehicle-id></aces-detail>
                                   <nonoem-type>A</nonoem-type>
                                   <nonoem-type>B</nonoem-type>
                               </reply>)

        ' Each error reads as its code attribute, a dash, then its text, in document order.
        Assert.Equal({"12 - Invalid VIN", "13 - No trims"}, response.ErrorList)
        ' Of the two message elements, only the first is kept.
        Assert.Equal("first", response.Message)
        Dim vehicle = Assert.Single(response.Vehicles)
        ' Engine joins the OEM engine text and the legacy designation with a space. NonoemType
        ' keeps the last of its two elements. Body is empty because no element gives it.
        Assert.Equal({"2018", "Honda", "Civic", "LX", "2.0L L4", "1", "V1", "77", "B", ""},
                     {vehicle.Year, vehicle.Make, vehicle.Model, vehicle.Submodel, vehicle.Engine, vehicle.AAIAID, vehicle.VIN, vehicle.ACESID, vehicle.NonoemType, vehicle.Body})
    End Sub

    <Fact>
    Public Sub TrimsThatDifferOnlyInAAIAIDGiveOneVehicle()
        Dim response = Decoded(<reply>
                                   <vin-info><vin>V1</vin></vin-info>
                                   <%= Trim("LX", "1") %>
                                   <%= Trim("LX", "2") %>
                                   <%= Trim("EX", "3") %>
                               </reply>)

        ' Trims LX/1 and LX/2 merge into one vehicle that keeps the first AAIA id, and document
        ' order stays, giving LX1 then EX3.
        Assert.Equal({"LX1", "EX3"}, response.Vehicles.Select(Function(v) v.Submodel & v.AAIAID))
        Assert.Empty(response.ErrorList)
    End Sub

    <Fact>
    Public Sub PostOfAKnownVINGivesItsTrims()
        ' Post supplies LOC1 and PD1 as the request's location and product data ids; the reply it
        ' returns stays raw until Decode runs.
        Dim response = New VelvaFenHistoryCheck(Of ResponseCFQuickVIN)("LOC1", "PD1").Post(New RequestCFQuickVIN(BaseUrl & "/quickvin", "2HGFC2F59JH000001"))
        response.Decode()

        Assert.Empty(response.ErrorList)
        ' Both trims share the ACES id 148411 but differ in submodel, engine and AAIA id.
        Assert.Equal({"2018 Honda Civic LX 2.0L L4 CVT 40001 148411", "2018 Honda Civic EX 1.5L Turbo L4 CVT 40002 148411"},
                     response.Vehicles.Select(Function(v) String.Join(" ", v.Year, v.Make, v.Model, v.Submodel, v.Engine, v.Transmission, v.AAIAID, v.ACESID)))
    End Sub

    <Fact>
    Public Sub PostOfAnUnknownVINGivesItsError()
        Dim response = New VelvaFenHistoryCheck(Of ResponseCFQuickVIN)("LOC1", "PD1").Post(New RequestCFQuickVIN(BaseUrl & "/quickvin", "UNKNOWN"))
        response.Decode()

        ' An unknown VIN gives a single code-2 error naming it and an empty vehicle list.
        Assert.Equal({"2 - VIN UNKNOWN not found"}, response.ErrorList)
        Assert.Empty(response.Vehicles)
    End Sub
End Class
