// Runs each library once against a server at the base URL given:
// dotnet run --project example -- BASE_URL VIN EMAIL
using System;
using AIVelvaFenHistoryCheck;
using GarvoTo;
using VelvafenServiceHistoryCheck;

// The three arguments are required in this order. TrimEnd drops a trailing slash so that paths
// such as "/quickvin" can be appended without a double slash.
string baseUrl = args[0].TrimEnd('/'), vin = args[1], email = args[2];
const string LocationId = "LOC1", ProductDataId = "PD1", ProviderId = "PROV1";

Run("Quick VIN", () =>
{
    // The response is decoded before Message, ErrorList and Vehicles are read.
    var response = new VelvaFenHistoryCheck<ResponseCFQuickVIN>(LocationId, ProductDataId).Post(new RequestCFQuickVIN(baseUrl + "/quickvin", vin));
    response.Decode();
    Console.WriteLine($"message: {response.Message}");
    response.ErrorList.ForEach(error => Console.WriteLine($"error: {error}"));
    response.Vehicles.ForEach(v => Console.WriteLine($"vehicle: {v.Year} {v.Make} {v.Model} {v.Submodel}, {v.Engine}, {v.Body}, {v.Transmission}"));
});

var history = new HistoryCheck();
Run("Service history", () =>
{
    // Setup runs inside Run, so an error there is printed like any other.
    history.Setup(baseUrl + "/history", ProductDataId, LocationId);
    var response = history.GetHistory(vin);
    // Write is used instead of WriteLine because Errors already ends each entry with a newline,
    // and it is empty when there are none.
    Console.Write(response.Errors);
    // serviceHistory is null when the call reported errors, so ?? [] turns each loop into a no-op.
    foreach (var line in response.serviceHistory?.DisplayRecordsFlat ?? []) Console.WriteLine($"service: {line}");
    foreach (var line in response.serviceHistory?.RecallRecordsFlat ?? []) Console.WriteLine($"recall: {line}");
    foreach (var line in response.serviceHistory?.ServiceCategoryFlat ?? []) Console.WriteLine($"category: {line}");
});

var signUp = new SignUp();
// This Setup runs outside Run, so an exception from it is not caught and stops the program.
signUp.Setup(baseUrl + "/garvoto", ProviderId, LocationId);
Run("Pitch", () =>
{
    var pitch = signUp.GetPitch().message;
    Console.WriteLine(pitch.intro);
    foreach (var bullet in pitch.bullets) Console.WriteLine($" * {bullet}");
    Console.WriteLine(pitch.outro);
});
// The state is printed before and after Signup so the change shows. Run again with the same email
// and VIN, both states read true and Signup reports a vehicleError.
Run("State", () => PrintState(signUp.GetState(email, vin)));
Run("Signup", () =>
{
    var result = signUp.Signup(email, vin);
    Console.WriteLine($"accountCreated: {result.accountCreated}, accountExists: {result.accountExists}, accountId: {result.accountId}, accountError: {result.accountError}");
    Console.WriteLine($"vehicleCreated: {result.vehicleCreated}, vehicleError: {result.vehicleError}");
});
Run("State", () => PrintState(signUp.GetState(email, vin)));

static void PrintState(GarvoTo.Responses.StateResponse state) =>
    Console.WriteLine($"accountExists: {state.accountExists}, vehicleExists: {state.vehicleExists}");

// An exception from a call is printed as one line, and the example goes on with the next call.
static void Run(string title, Action call)
{
    // Every call is announced by its title, so error lines can be matched to the call that failed.
    Console.WriteLine($"== {title}");
    try { call(); }
    catch (Exception e) { Console.WriteLine($"error: {e.Message}"); }
}
