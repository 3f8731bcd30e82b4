using System;
using System.Linq;
using VelvafenServiceHistoryCheck;
using Xunit;

public class HistoryCheckTests
{
    // The stand-in server, started once on a free loopback port with its own data file.
    static readonly string BaseUrl = StubServer.Start("--urls", "http://127.0.0.1:0").Urls.First();

    static HistoryCheck Client()
    {
        var client = new HistoryCheck();
        client.Setup(BaseUrl + "/history", "PD1", "LOC1");
        return client;
    }

    [Fact]
    public void GetHistorySplitsAndOrdersTheRecords()
    {
        var response = Client().GetHistory("2HGFC2F59JH000001");
        var history = response.serviceHistory;

        // A successful call leaves Errors as an empty string, not null.
        Assert.Equal("", response.Errors);
        Assert.Equal("2HGFC2F59JH000001", history.vin);
        // Two services on one visit share a display record, joined by Environment.NewLine, and the
        // newest visit comes first.
        Assert.Equal(new[] { "2024-03-15|36100|Oil change" + Environment.NewLine + "Tire rotation|service", "2023-01-20|24050|Brake inspection|service" }, history.DisplayRecordsFlat);
        Assert.Equal(new[] { "2022-06-01||Airbag inflator recall|recall" }, history.RecallRecordsFlat);
        // Categories give one entry per service, oldest first, with each word capitalised.
        Assert.Equal(new[] { "2023-01-20|24050|Brake Inspection", "2024-03-15|36100|Oil Change", "2024-03-15|36100|Tire Rotation" }, history.ServiceCategoryFlat);
    }

    [Fact]
    public void AnUnknownVINGivesErrorsAndNoHistory()
    {
        var response = Client().GetHistory("UNKNOWN");

        // The server's error entry arrives as "code: message" ending with a newline, and no
        // history object is built.
        Assert.Equal("404: No service history for VIN UNKNOWN" + Environment.NewLine, response.Errors);
        Assert.Null(response.serviceHistory);
    }

    [Fact]
    public void GetHistoryFailsBeforeSetup()
    {
        Assert.Equal("Missing values. Please run setup method.", Assert.Throws<Exception>(() => new HistoryCheck().GetHistory("2HGFC2F59JH000001")).Message);
    }
}
