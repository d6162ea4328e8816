/*
 * Tests 003's web endpoints and its Ockto client library against the Ockto service that
 * OcktoFixture starts. The endpoint tests go through the in-process host's HttpClient. The library
 * tests build OcktoClient, OcktoApi and Config directly. Parallel runs are disabled for the
 * assembly because tests swap Console.Out and change process-wide environment variables that the
 * hosted Program and Config.FromEnvironment also read.
 */
using System.Net.Http.Json;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json;
using Fit.Fin.Ockto.Client;
using Fit.Fin.Ockto.Client.Models;
using Ockto.RequestSigning;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Models.Tests;

/// <summary>
/// One OcktoFixture is shared by every test in the class, so the service process and the host start
/// once per run.
/// </summary>
public class ModelsTests(OcktoFixture ockto) : IClassFixture<OcktoFixture>
{
    /// <summary>
    /// User "broker" and provider "fit" match what the fixture passes to the service. Password and
    /// key vary per test so that a request can be made to fail.
    /// </summary>
    Config ConfigWith(string password, string key) => new Config
    {
        apiBaseUrl = OcktoFixture.Url, apiUser = "broker", apiPassword = password, apiProvider = "fit", sshPrivateKey = key,
    };

    [Fact]
    public async Task SessionsAnswersDeepLinkAndQrCode()
    {
        // The service adds a testCase parameter to the deep link only when the request carries a
        // TestCase, so the assertion further down checks that IsTestMode reached it as TS001.
        var reply = await ockto.Web.PostAsJsonAsync("/api/sessions",
            new { ExternalReference = "case-42", ReturnUrl = "https://broker.example/done", ReturnUrlText = "Back", IsTestMode = true });
        var session = await reply.Content.ReadFromJsonAsync<JsonElement>();

        Assert.False(session.GetProperty("hasError").GetBoolean());
        var link = session.GetProperty("deepLinkUrl").GetString()!;
        Assert.Contains("reference=case-42", link);
        Assert.Contains("testCase=TS001", link);
        // The service returns the QR data as the deep link's UTF-8 bytes. The app answers it as
        // Base64 text, so decoding that text must give back the link exactly.
        Assert.Equal(link, Encoding.UTF8.GetString(session.GetProperty("qrCode").GetBytesFromBase64()));
    }

    [Fact]
    public async Task DataAnswersDocumentsOfCdidAndPerson()
    {
        // The service answers 400 unless BirthDate is yyyy-MM-dd, and it builds each document URL
        // as /documents/{cdid}/{person}/{type}.
        var reply = await ockto.Web.PostAsJsonAsync("/api/data",
            new { CDID = "cd-7", ID = "p-1", BirthDate = "1980-02-03", Initials = "J.", SurName = "Jansen" });

        // This only passes if the app's request listed PDF among the requested documents for cd-7
        // and p-1.
        Assert.Contains("/documents/cd-7/p-1/PDF", await reply.Content.ReadAsStringAsync());
    }

    [Fact]
    public async Task AvailabilityAnswersDatasources()
    {
        var body = await ockto.Web.GetStringAsync("/api/availability");

        // The service echoes the request's OcktoType and lists PSD2 only when Psd2InfoIncluded is
        // true, so these check what the app asked for.
        Assert.Contains("\"OcktoType\":\"S\"", body);
        Assert.Contains("\"PSD2\"", body);
    }

    [Fact]
    public void LibraryShowsConfigSignsAndParsesSignature()
    {
        var key = File.ReadAllText(ockto.KeyFile);
        var output = new StringWriter();
        // Console.Out is restored in finally so that a throwing DisplayConfig cannot leave later
        // tests writing into this buffer.
        var console = Console.Out;
        Console.SetOut(output);
        try { new OcktoClient(ConfigWith("secret", key)).DisplayConfig(); }
        finally { Console.SetOut(console); }
        Assert.Contains("********", output.ToString());
        // The password must appear masked, and no part of the PEM key may be printed.
        Assert.DoesNotContain("PRIVATE KEY", output.ToString());

        var digest = OcktoApi.GenerateDigest(SignatureAlgorithm.RSASHA256, "{}");
        // The digest is the Base64 SHA-256 of the body's UTF-8 bytes; "{}"u8 gives those same
        // bytes.
        Assert.Equal(Convert.ToBase64String(SHA256.HashData("{}"u8)), digest);
        // A fixed Date keeps the signing string rebuilt below predictable.
        var headers = new Dictionary<string, string> { ["Date"] = "Tue, 01 Dec 2026 10:00:00 GMT", ["Digest"] = "SHA-256=" + digest };
        // The method is passed in lower case; the signing string below expects POST, so
        // verification checks that it is upper-cased.
        var header = OcktoApi.GenerateSignature("post", "/V2/X", headers, SignatureAlgorithm.RSASHA256, key).ToString();

        var parsed = new HttpSignature(header);
        Assert.Equal(SignatureAlgorithm.RSASHA256, parsed.Algorithm);
        Assert.Equal("(request-target) date digest", parsed.Headers);
        Assert.Equal(header, parsed.ToString());
        // The signature value is the last parameter of the header.
        Assert.EndsWith(",signature=\"" + parsed.Signature + "\"", header);
        using var rsa = RSA.Create();
        rsa.ImportFromPem(key);
        // Each covered header becomes "name: value\n", in the order of parsed.Headers, which is
        // the same way the service rebuilds it.
        var signed = "(request-target): POST /V2/X\ndate: Tue, 01 Dec 2026 10:00:00 GMT\ndigest: SHA-256=" + digest + "\n";
        // RSA with PKCS#1 v1.5 padding and SHA-256, matching RSASHA256 and the service's check.
        Assert.True(rsa.VerifyData(Encoding.UTF8.GetBytes(signed), Convert.FromBase64String(parsed.Signature),
            HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1));
    }

    [Fact]
    public void FromEnvironmentThrowsOnMissingVariableOrKeyFile()
    {
        try
        {
            Environment.SetEnvironmentVariable("PASSWORD", null);
            // Assert.Throws needs the exact type Exception, not a subclass.
            Assert.Equal("PASSWORD not set", Assert.Throws<Exception>(Config.FromEnvironment).Message);

            Environment.SetEnvironmentVariable("SSH_PRIVATE_KEY_FILE", ockto.KeyFile + ".missing");
            // PASSWORD is still unset here, so this message only comes if FromEnvironment checks
            // the key file before it checks PASSWORD.
            Assert.Equal("SSH_PRIVATE_KEY_FILE not found", Assert.Throws<Exception>(Config.FromEnvironment).Message);
        }
        finally
        {
            // The fixture's values are put back because the hosted Program and the other tests
            // read the same process environment.
            Environment.SetEnvironmentVariable("PASSWORD", "secret");
            Environment.SetEnvironmentVariable("SSH_PRIVATE_KEY_FILE", ockto.KeyFile);
        }
    }

    [Fact]
    public async Task StartSessionHasErrorWhenSignatureRefused()
    {
        // A fresh key pair the service does not know. The signature fails against the fixture's
        // public key, and StartSession surfaces the service's message instead of throwing.
        using var otherKey = RSA.Create(2048);
        var session = await new OcktoClient(ConfigWith("secret", otherKey.ExportPkcs8PrivateKeyPem()))
            .StartSession("case-42", "https://broker.example/done", "Back", false);

        Assert.True(session.HasError);
        Assert.Equal("Signature does not verify", session.ErrorMessage);
    }

    [Fact]
    public async Task GetDataAnswersEmptyWhenRefused()
    {
        // With a wrong password the token request gets 401, and GetData answers an empty string
        // rather than throwing.
        var data = await new OcktoClient(ConfigWith("wrong", File.ReadAllText(ockto.KeyFile))).GetData("cd-7", "p-1");

        Assert.Equal("", data);
    }
}
