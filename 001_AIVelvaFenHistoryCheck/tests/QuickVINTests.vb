Imports Xunit

Public Class QuickVINTests
    Private Shared Function Decoded(ByVal reply As XElement) As ResponseCFQuickVIN
        Dim response As New ResponseCFQuickVIN(200, reply.ToString)
        response.Decode()
        Return response
    End Function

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

        Assert.Equal({"12 - Invalid VIN", "13 - No trims"}, response.ErrorList)
        Assert.Equal("first", response.Message)
        Dim vehicle = Assert.Single(response.Vehicles)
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

        Assert.Equal({"LX1", "EX3"}, response.Vehicles.Select(Function(v) v.Submodel & v.AAIAID))
        Assert.Empty(response.ErrorList)
    End Sub
End Class
