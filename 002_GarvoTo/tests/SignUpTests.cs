using System;
using System.Linq;
using GarvoTo;
using Xunit;

public class SignUpTests
{
    // The stand-in server, started once on a free loopback port with its own data file.
    static readonly string BaseUrl = StubServer.Start("--urls", "http://127.0.0.1:0").Urls.First();

    /// <summary>
    /// Calls need Setup first; without it they throw, as the last test checks.
    /// </summary>
    static SignUp Client()
    {
        var client = new SignUp();
        client.Setup(BaseUrl + "/garvoto", "PROV1", "LOC1");
        return client;
    }

    [Fact]
    public void GetPitchGivesTheDataPitch()
    {
        var pitch = Client().GetPitch().message;

        // These strings must match the "pitch" object in the server's data file, which the server
        // returns unchanged.
        Assert.Equal("Never miss a service again.", pitch.intro);
        Assert.Equal(3, pitch.bullets.Length);
        Assert.Equal("Sign up today, it is free.", pitch.outro);
    }

    [Fact]
    public void SignupEnrollsOnceAndGetStateTellsIt()
    {
        var client = Client();
        // The state is read before any enrollment, so both flags are false only while this email
        // is unused on the server.
        var before = client.GetState("pat@example.com", "VIN1");
        var first = client.Signup("pat@example.com", "VIN1");
        var after = client.GetState("pat@example.com", "VIN1");
        // Repeating the same email and VIN finds the existing account, with the same id, and the
        // VIN already in its set, so nothing is created and vehicleError is filled.
        var second = client.Signup("pat@example.com", "VIN1");

        Assert.False(before.accountExists || before.vehicleExists);
        Assert.True(first.accountCreated && first.vehicleCreated);
        Assert.True(after.accountExists && after.vehicleExists);
        Assert.True(second.accountExists);
        Assert.False(second.accountCreated || second.vehicleCreated);
        Assert.Equal(first.accountId, second.accountId);
        Assert.NotNull(second.vehicleError);
    }

    [Fact]
    public void CallsFailBeforeSetupAndWithTheServerErrorText()
    {
        Assert.Equal("Missing values. Please run setup method.", Assert.Throws<Exception>(() => new SignUp().GetPitch()).Message);
        // "nobody" has no '@', so the server answers 400 and its error text becomes the exception
        // message.
        Assert.Equal("'nobody' is not an email address", Assert.Throws<Exception>(() => Client().Signup("nobody", "VIN1")).Message);
    }
}
