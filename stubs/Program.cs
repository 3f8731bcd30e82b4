// Stand-in server for the three outside vehicle-data services (quick VIN, service history and
// signup), for trying and testing the libraries on loopback. Every answer is computed from the
// request and the data file (--data, vehicles.json beside the program by default).
using System.Text.Json.Nodes;
using System.Xml.Linq;

StubServer.Start(args).WaitForShutdown();

public static class StubServer
{
    /// <summary>
    /// Starts the server without blocking; "--urls http://127.0.0.1:0" picks a free port, which
    /// the returned application's Urls then tell.
    /// </summary>
    public static WebApplication Start(params string[] args)
    {
        var builder = WebApplication.CreateBuilder(args);
        var app = builder.Build();
        var data = JsonNode.Parse(File.ReadAllText(builder.Configuration["data"] ?? Path.Combine(AppContext.BaseDirectory, "vehicles.json")));
        var vehicles = data["vehicles"].AsObject();
        var accounts = new Dictionary<string, (string Id, HashSet<string> Vins)>();

        // Errors travel in a 200 reply, since the quick VIN client throws on any other status.
        app.MapPost("/quickvin", async (HttpRequest request) =>
        {
            var body = XDocument.Parse(await new StreamReader(request.Body).ReadToEndAsync()).Root;
            string vin = (string)body.Element("vin") ?? "";
            XElement reply;
            if (string.IsNullOrEmpty((string)body.Element("location-id")) || string.IsNullOrEmpty((string)body.Element("product-data-id")))
                reply = QuickVinError("1", "location-id and product-data-id are required");
            else if (vehicles[vin]?["quickVin"] is JsonObject quickVin)
            {
                var trims = quickVin["trims"].AsArray();
                reply = new XElement("quick-vin-response",
                    new XElement("message", $"{trims.Count} trim(s) found for VIN {vin}"),
                    new XElement("vin-info", new XElement("vin", vin)),
                    trims.Select(t => new XElement("trim", new XAttribute("submodel", (string)t["submodel"]),
                        t.AsObject().Where(p => p.Key != "submodel").Select(p => ToXml(p.Key, p.Value)))),
                    quickVin.Where(p => p.Key != "trims").Select(p => ToXml(p.Key, p.Value)));
            }
            else
                reply = QuickVinError("2", $"VIN {vin} not found");
            return Results.Content(reply.ToString(), "text/xml");
        });

        app.MapPost("/history", (JsonObject request) =>
        {
            if (string.IsNullOrEmpty((string)request["locationId"]) || string.IsNullOrEmpty((string)request["productDataId"]))
                return Results.BadRequest();
            string vin = (string)request["vin"] ?? "";
            var reply = new JsonObject { ["velvafenRequest"] = request };
            if (vehicles[vin]?["serviceHistory"]?.DeepClone() is JsonObject history)
            {
                history["vin"] = vin;
                reply["serviceHistory"] = history;
            }
            else
                reply["errorMessages"] = new JsonObject { ["errors"] = new JsonArray(new JsonObject { ["code"] = "404", ["message"] = $"No service history for VIN {vin}" }) };
            return Results.Ok(reply);
        });

        var garvoto = app.MapGroup("/garvoto").AddEndpointFilter((context, next) =>
        {
            var request = context.GetArgument<JsonObject>(0);
            return string.IsNullOrEmpty((string)request["providerId"]) || string.IsNullOrEmpty((string)request["locationId"])
                ? ValueTask.FromResult<object>(Results.BadRequest(new { error = "providerId and locationId are required" }))
                : next(context);
        });
        garvoto.MapPost("/pitch", (JsonObject request) => Results.Ok(new { message = data["pitch"] }));
        garvoto.MapPost("/state", (JsonObject request) =>
        {
            lock (accounts)
            {
                accounts.TryGetValue((string)request["email"] ?? "", out var account);
                return Results.Ok(new { accountExists = account.Id != null, vehicleExists = account.Vins?.Contains((string)request["vin"] ?? "") == true });
            }
        });
        garvoto.MapPost("/enroll", (JsonObject request) =>
        {
            string email = (string)request["email"] ?? "", vin = (string)request["vin"];
            if (!email.Contains('@'))
                return Results.BadRequest(new { error = $"'{email}' is not an email address" });
            if (string.IsNullOrEmpty(vin))
                return Results.BadRequest(new { error = "A VIN is required" });
            lock (accounts)
            {
                bool accountCreated = !accounts.TryGetValue(email, out var account);
                if (accountCreated)
                    accounts[email] = account = ((accounts.Count + 1).ToString(), new HashSet<string>());
                bool vehicleCreated = account.Vins.Add(vin);
                return Results.Ok(new
                {
                    accountCreated,
                    accountExists = !accountCreated,
                    accountId = account.Id,
                    vehicleCreated,
                    vehicleError = vehicleCreated ? null : $"VIN {vin} is already enrolled"
                });
            }
        });

        app.Start();
        return app;
    }

    /// <summary>
    /// An object becomes an element holding one child per property; any other value becomes
    /// the element's text.
    /// </summary>
    static XElement ToXml(string name, JsonNode value) =>
        value is JsonObject children ? new XElement(name, children.Select(p => ToXml(p.Key, p.Value))) : new XElement(name, (string)value);

    static XElement QuickVinError(string code, string message) =>
        new XElement("quick-vin-response", new XElement("errors", new XAttribute("code", code), message), new XElement("message", "The request failed"));
}
