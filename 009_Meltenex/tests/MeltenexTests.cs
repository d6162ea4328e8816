/*
 * Runs Program.Main in-process against the Meltenex service that StandInFixture starts on port
 * 5104. Each test captures the printed JSON and checks it, along with the log and copy files that
 * ApiClient writes under LOG and LOG_JSON in the test output folder. Tests that need a known
 * application first send a new one, because the service keeps applications in memory and numbers
 * them in call order.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Threading;
using Newtonsoft.Json.Linq;
using Xunit;

/// <summary>Starts the Meltenex stand-in (stubs/Meltenex) on 127.0.0.1:5104 for the tests and stops it after.</summary>
public sealed class StandInFixture : IDisposable
{
	public readonly string Root;
	private readonly Process process;

	public StandInFixture()
	{
		string dir = AppDomain.CurrentDomain.BaseDirectory;
		while (!File.Exists(Path.Combine(dir, "Security.sln"))) dir = Path.GetDirectoryName(dir.TrimEnd('/'));
		Root = dir;
		// The program assumes its LOG and LOG_JSON folders exist (MONO_IOMAP=all turns its "\" into "/").
		Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "LOG");
		Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "LOG_JSON");
		// The DLL path is relative, so WorkingDirectory must be Root.
		process = Process.Start(new ProcessStartInfo("dotnet", "stubs/Meltenex/bin/Debug/net10.0/MeltenexService.dll --user broker --password s3cret --port 5104")
		{ WorkingDirectory = Root, UseShellExecute = false, RedirectStandardOutput = true });
		// Tries a TCP connection up to 100 times, 100 ms apart. The first success returns from the
		// constructor; if none succeeds, construction fails.
		for (int i = 0; i < 100; i++)
		{
			try { new TcpClient("127.0.0.1", 5104).Close(); return; } catch (SocketException) { Thread.Sleep(100); }
		}
		throw new Exception("stand-in did not start");
	}

	public void Dispose()
	{
		process.Kill();
	}
}

public sealed class MeltenexTests : IClassFixture<StandInFixture>
{
	private const string Url = "http://127.0.0.1:5104/";
	private readonly StandInFixture fx;

	public MeltenexTests(StandInFixture fx)
	{
		this.fx = fx;
	}

	/// <summary>
	/// Main writes one JSON object to the console. Console.Out is restored in finally, so an
	/// exception from Main propagates without leaving the console redirected.
	/// </summary>
	private static JObject Run(params string[] args)
	{
		TextWriter console = Console.Out;
		StringWriter output = new StringWriter();
		Console.SetOut(output);
		try { Program.Main(args); } finally { Console.SetOut(console); }
		return JObject.Parse(output.ToString());
	}

	private string Sample(string name)
	{
		return Path.Combine(fx.Root, "009_Meltenex", "samples", name);
	}

	private string Send()
	{
		return (string)Run(Url, "broker", "s3cret", "x", "send", Sample("request.json"))["applicationNumber"];
	}

	private static string LogText()
	{
		// The log file is named by today's date as yyyyMMdd.
		return File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "LOG\\" + DateTime.Today.ToString("yyyyMMdd") + ".log");
	}

	[Fact]
	public void Send_ReturnsApplicationNumber_AndWritesDebugFiles()
	{
		JObject result = Run(Url, "broker", "s3cret", "x", "send", Sample("request.json"));
		Assert.Equal("201", (string)result["statusCode"]);
		Assert.False(string.IsNullOrEmpty((string)result["applicationNumber"]));
		// The JSON copy is named after the request's external reference in the sample.
		string json = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "LOG_JSON\\REF-2024-001.json");
		Assert.Equal("Jansen", (string)JObject.Parse(json)["consumerCustomerData"][0]["lastName"]);
		// ApiClient logs the creation status and the raw response body, which starts with
		// applicationNumber.
		Assert.Contains("Status Creación :Created Detalle : {\"applicationNumber\":\"" + result["applicationNumber"], LogText());
	}

	[Fact]
	public void Query_ReturnsDocumentStatus()
	{
		string number = Send();
		JObject result = Run(Url, "broker", "s3cret", "x", "query", number);
		Assert.Equal("200", (string)result["statusCode"]);
		// The service asks each applicant for Identification, and for a Payslip when income
		// sources are given. A freshly sent application has received neither, so both are Missing.
		Assert.Equal(new[] { "Identification:Missing", "Payslip:Missing" },
			((JArray)result["DocumentInfoList"]).Select(d => d["DocumentType"] + ":" + d["DocumentTypeStatus"]));
		Assert.Contains("Status Consulta :OK", LogText());
	}

	[Fact]
	public void Upload_ReportsAllDocumentsOk()
	{
		string number = Send();
		string submission = Path.GetTempFileName();
		// Application number 1001 in the sample is swapped for this test's own number, so the
		// upload goes to an application the service knows, whatever order the tests run in.
		File.WriteAllText(submission, File.ReadAllText(Sample("submission.json")).Replace("\"1001\"", "\"" + number + "\""));
		string copy = AppDomain.CurrentDomain.BaseDirectory + "LOG_JSON\\" + number + "_501.json";
		// Deleting any earlier copy ensures the assertion below reads the file this run writes.
		File.Delete(copy);
		JObject result = Run(Url, "broker", "s3cret", "x", "upload", submission);
		// The document answer spells its status property Statuscode, unlike the statusCode of send
		// and query.
		Assert.Equal("200", (string)result["Statuscode"]);
		Assert.True((bool)result["AllDocumentsAreOK"]);
		Assert.Equal(502, (int)JObject.Parse(File.ReadAllText(copy))["DocumentList"][1]["DocumentId"]);
	}

	[Fact]
	public void RefusedCredentials_AreReadIntoTheResult()
	{
		// The wrong password is refused with 401 before any endpoint runs; ApiClient still reads
		// the error body into the result.
		JObject result = Run(Url, "broker", "wrong", "x", "send", Sample("request.json"));
		Assert.Equal("401", (string)result["statusCode"]);
		Assert.Null((string)result["applicationNumber"]);
		Assert.NotEmpty((JArray)result["Errors"]);
	}

	[Fact]
	public void NoAnswer_GivesStatusZeroText()
	{
		// Nothing listens on port 1, so every command gets no answer and reports status 0 with
		// this text.
		const string url = "http://127.0.0.1:1/";
		const string text = "0. Comunicación exitosa, pero no pude obtener respuesta.";
		Assert.Equal(text, (string)Run(url, "broker", "s3cret", "x", "send", Sample("request.json"))["statusCodeDescription"][0]);
		JObject query = Run(url, "broker", "s3cret", "x", "query", "1001");
		Assert.Equal("0", (string)query["statusCode"]);
		Assert.Equal(text, (string)query["statusCodeDescription"][0]);
		JObject upload = Run(url, "broker", "s3cret", "x", "upload", Sample("submission.json"));
		Assert.Equal("0", (string)upload["Statuscode"]);
		Assert.Equal(text, (string)upload["statusCodeDescription"][0]);
	}

	[Fact]
	public void EmptyErrorBody_KeepsTheStatus()
	{
		// The /v1/ paths are not mapped, so the service answers 404 with an empty body even though
		// the credentials pass.
		const string url = "http://127.0.0.1:5104/v1/";
		Assert.Equal("404", (string)Run(url, "broker", "s3cret", "x", "query", "1001")["statusCode"]);
		Assert.Equal("404", (string)Run(url, "broker", "s3cret", "x", "upload", Sample("submission.json"))["Statuscode"]);
	}

	[Fact]
	public void IniValues_GoThroughKernel32StandIn()
	{
		string file = Path.GetTempFileName();
		// A write and read round trip on a temp file. A key that is not present gives back the
		// default "none".
		Assert.True(IniHelper.WriteIniValue(file, "Main", "Key", "Value1"));
		Assert.Equal("Value1", IniHelper.ReadIniValue(file, "Main", "Key", "none"));
		Assert.Equal("none", IniHelper.ReadIniValue(file, "Main", "Other", "none"));
	}
}
