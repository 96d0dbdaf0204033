/*
 * Starts the stub fax server once per test class as an xUnit class fixture, then runs each built
 * console program under mono with command-line switches and checks what it printed. All tests
 * share that server and its in-memory faxes, so each test sends under a fresh user code. The
 * server is started with a delivery delay of 3600 seconds, so a fax stays Queued for the whole
 * run; the Queued status and the kill and resend steps the tests expect depend on that.
 */
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using Xunit;

namespace Programs.Tests;

/// <summary>Starts stubs/FaxServer on a free localhost port for the tests, and stops it after.</summary>
public sealed class FaxServer : IDisposable
{
    public static readonly string Root = FindRoot();
    /// <summary>
    /// The build configuration is read from the test's own output folder: for
    /// ".../bin/Debug/net10.0/" the parent is "Debug". The server and the programs are then looked
    /// up under that same configuration.
    /// </summary>
    public static readonly string Configuration = new DirectoryInfo(AppContext.BaseDirectory).Parent!.Name;
    /// <summary>
    /// Assigned before the constructor body runs, so the port is known when the server's URL is
    /// built.
    /// </summary>
    public readonly int Port = FreePort();
    public readonly string[] Files;
    private readonly Process server;

    public FaxServer()
    {
        var dll = Path.Combine(Root, "stubs", "FaxServer", "bin", Configuration, "net10.0", "FaxServer.dll");
        var start = new ProcessStartInfo("dotnet") { UseShellExecute = false, RedirectStandardOutput = true };
        // "--urls" sets the listening address, and "--DeliverySeconds" overrides the stub's
        // configured delivery delay.
        foreach (var arg in new[] { dll, "--urls", $"https://localhost:{Port}", "--DeliverySeconds", "3600" })
            start.ArgumentList.Add(arg);
        server = Process.Start(start)!;
        // Standard output is redirected, so it is read and discarded; otherwise the child could
        // block once the pipe buffer fills.
        server.OutputDataReceived += (_, _) => { };
        server.BeginOutputReadLine();
        // Polls every 200 ms for up to 60 seconds and stops early if the server process has
        // already exited.
        var until = DateTime.UtcNow.AddSeconds(60);
        while (!Listening())
        {
            if (DateTime.UtcNow > until || server.HasExited) throw new InvalidOperationException("stubs/FaxServer did not start");
            Thread.Sleep(200);
        }
        // Two temporary files, one ".pdf" and one ".txt", each holding "page". They are passed to
        // SendFax through its /f switch and deleted in Dispose.
        Files = new[] { ".pdf", ".txt" }.Select(extension =>
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + extension);
            File.WriteAllText(file, "page");
            return file;
        }).ToArray();
    }

    public void Dispose()
    {
        // Passing true kills the whole process tree, not only the dotnet host.
        server.Kill(true);
        foreach (var file in Files) File.Delete(file);
    }

    private bool Listening()
    {
        // A successful TCP connect is taken to mean the server is accepting requests.
        try { using var client = new TcpClient("localhost", Port); return true; }
        catch (SocketException) { return false; }
    }

    private static int FreePort()
    {
        // Binding to port 0 makes the OS pick a free port, which is read back and released for the
        // server to take.
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        var port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        return port;
    }

    private static string FindRoot()
    {
        var dir = new DirectoryInfo(AppContext.BaseDirectory);
        while (!File.Exists(Path.Combine(dir.FullName, "FaxClient.slnx"))) dir = dir.Parent!;
        return dir.FullName;
    }
}

public class ProgramsTests : IClassFixture<FaxServer>
{
    private readonly FaxServer server;

    public ProgramsTests(FaxServer server) => this.server = server;

    /// <summary>Runs a program as a user does, with mono, and returns what it printed.</summary>
    private static string Run(string program, params string[] args)
    {
        // Expects each program's .NET Framework 4.8 build under the same configuration as the
        // tests.
        var exe = Path.Combine(FaxServer.Root, program, "bin", FaxServer.Configuration, "net48", program + ".exe");
        var start = new ProcessStartInfo("mono") { UseShellExecute = false, RedirectStandardOutput = true };
        start.ArgumentList.Add(exe);
        foreach (var arg in args) start.ArgumentList.Add(arg);
        using var process = Process.Start(start)!;
        // All output is read before WaitForExit, so the child cannot stall on a full pipe.
        var output = process.StandardOutput.ReadToEnd();
        process.WaitForExit();
        return output;
    }

    /// <summary>
    /// These are the four switches every program needs besides /u. The tests expect "secret" to be
    /// accepted and "wrong" to be rejected.
    /// </summary>
    private string[] Account(string password = "secret") =>
        new[] { "/h:localhost", $"/p:{server.Port}", "/e:user@localhost", $"/P:{password}" };

    private string Send(string userCode) =>
        Run("TestSendFax", Account().Concat(new[] { "/d:5551234", "/A:ACC1", $"/u:{userCode}", "/f:" + string.Join(";", server.Files) }).ToArray());

    /// <summary>
    /// The stub keys faxes by email and user code, so a fresh code keeps tests from overwriting
    /// each other's faxes.
    /// </summary>
    private static string NewUserCode() => "UC" + Guid.NewGuid().ToString("N");

    [Fact]
    public void SendFaxSendsTwoFilesAndPrintsTheTransactionId()
    {
        var userCode = NewUserCode();
        var output = Send(userCode);
        Assert.Matches(@"SendFax Response Transaction ID: \S+", output);
        Assert.Contains("User Code: " + userCode, output);
    }

    [Fact]
    public void QueryFaxShowsTheSentFax()
    {
        var userCode = NewUserCode();
        Send(userCode);
        var output = Run("TestQueryFax", Account().Append($"/u:{userCode}").ToArray());
        Assert.Contains("QueryFax Response Destination : 5551234", output);
        Assert.Contains("QueryFax Response Account Code : ACC1", output);
        // Still Queued, because the 3600-second delay has not passed. Attempt 1 is the count the
        // stub sets on send.
        Assert.Contains("QueryFax Response Status : Queued", output);
        Assert.Contains("QueryFax Response Attempt Number : 1", output);
    }

    [Fact]
    public void KillFaxKillsAQueuedFax()
    {
        var userCode = NewUserCode();
        Send(userCode);
        Assert.Contains("KillFax Response : Killed", Run("TestKillFax", Account().Append($"/u:{userCode}").ToArray()));
    }

    [Fact]
    public void ResendFaxResendsAKilledFaxToAnotherNumber()
    {
        var userCode = NewUserCode();
        Send(userCode);
        // The fax is killed first because the stub resends only a fax that is Failed, Killed or
        // Sent. A queued one would just report that it is still queued.
        Run("TestKillFax", Account().Append($"/u:{userCode}").ToArray());
        Assert.Contains("ResendFax Response : Queued", Run("TestResendFax", Account().Concat(new[] { $"/u:{userCode}", "/d:5559876" }).ToArray()));
        var query = Run("TestQueryFax", Account().Append($"/u:{userCode}").ToArray());
        // A resend takes the new destination and raises the attempt count from 1 to 2.
        Assert.Contains("QueryFax Response Destination : 5559876", query);
        Assert.Contains("QueryFax Response Attempt Number : 2", query);
    }

    [Theory]
    [InlineData("TestKillFax", "Usage : KillFax")]
    [InlineData("TestResendFax", "Usage : ResendFax")]
    [InlineData("TestQueryFax", "Usage : QueryFax")]
    [InlineData("TestSendFax", "Usage : SendFax")]
    public void ArgumentsAreChecked(string program, string usage)
    {
        // With only /h given, /p is the first switch the checks find missing.
        var missing = Run(program, "/h:localhost");
        Assert.Contains("/p:<Port> required field", missing);
        Assert.Contains(usage, missing);
        // "localhost" lacks the leading "/", so parsing stops with this message. Exact equality
        // also proves no usage text follows.
        Assert.Equal("Invalid parameter:localhost" + Environment.NewLine, Run(program, "/h:x", "localhost"));
    }

    [Fact]
    public void SendFaxWithoutFilesPrintsItsMessage()
    {
        var output = Run("TestSendFax", Account().Append("/d:5551234").ToArray());
        Assert.Contains("/f:<filepath> Must have at least one file to fax.", output);
        Assert.DoesNotContain("Usage", output);
    }

    [Theory]
    [InlineData("TestKillFax", "Kill Fax Exception: ")]
    [InlineData("TestResendFax", "Resend Fax Exception: ")]
    [InlineData("TestQueryFax", "Query Fax Exception: ")]
    [InlineData("TestSendFax", "Send Fax Exception: ")]
    public void AWrongPasswordPrintsTheServiceFault(string program, string prefix)
    {
        // The stub checks the password before looking at the operation or the user code. So the
        // same fault comes back for every program, and UC1 need not exist.
        var args = Account("wrong").Concat(new[] { "/u:UC1", "/d:5551234", "/f:" + server.Files[0] }).ToArray();
        Assert.Equal(prefix + "Invalid email address or password" + Environment.NewLine, Run(program, args));
    }
}
