// Stand-in for the Ockto service (the outside data-collection service that 008_Fit's OcktoClient
// calls), which can't be reached here. It serves the four /V2 endpoints the client uses, on
// 127.0.0.1 only, and computes every answer from the request:
//   - StartOcktoSession and GetTokenForUserNamePassword check the Digest header against the body
//     and the Authorization signature against the public key PUBLIC_KEY_FILE;
//   - a token is issued only for USERNAME, PASSWORD and PROVIDER, and only issued tokens are taken;
//   - a session's deep link and QR data (the deep link's UTF-8 bytes as ints) come from the request;
//   - data and availability answers are built from the request body (a data request's BirthDate must be YYYY-MM-DD).
// Settings come from the environment or the command line (--USERNAME u --PASSWORD p ...).
using System.Collections.Concurrent;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json.Nodes;
using Ockto.RequestSigning;

var builder = WebApplication.CreateBuilder(args);
var url = builder.Configuration["urls"] ?? "http://127.0.0.1:5101";
if (!new Uri(url).IsLoopback) throw new Exception("The Ockto stand-in listens on 127.0.0.1 only");
builder.WebHost.UseUrls(url);
builder.Services.ConfigureHttpJsonOptions(o => o.SerializerOptions.PropertyNamingPolicy = null);

string Setting(string key) => builder.Configuration[key] is { Length: > 0 } v ? v : throw new Exception(key + " not set");
var user = Setting("USERNAME");
var password = Setting("PASSWORD");
var provider = Setting("PROVIDER");
var publicKey = RSA.Create();
publicKey.ImportFromPem(File.ReadAllText(Setting("PUBLIC_KEY_FILE")));
var tokens = new ConcurrentDictionary<string, string>();
var sessions = 0;

var app = builder.Build();

app.MapPost("/V2/GetTokenForUserNamePassword", async (HttpRequest request) =>
{
    var (body, error) = await ReadSigned(request);
    if (error != null) return Results.Json(new { Result = (string?)null, HasError = true, ResultMessage = error }, statusCode: 401);
    if ((string?)body!["UserName"] != user || (string?)body["Password"] != password || (string?)body["Provider"] != provider)
        return Results.Json(new { Result = (string?)null, HasError = true, ResultMessage = "Unknown user, password or provider" }, statusCode: 401);
    var token = Convert.ToHexString(RandomNumberGenerator.GetBytes(16));
    tokens[token] = user;
    return Results.Json(new { Result = token, HasError = false, ResultMessage = "" });
});

app.MapPost("/V2/StartOcktoSession", async (HttpRequest request) =>
{
    var (body, error) = await ReadSigned(request);
    if (error == null && (string?)body!["Provider"] != provider) error = "Unknown provider";
    if (error == null && string.IsNullOrEmpty((string?)body!["Id"])) error = "Id missing";
    if (error != null)
        return Results.Json(new { Result = new { DeepLinkUrl = (string?)null, QrCode = Array.Empty<int>(), HasError = true, ResultMessage = error } }, statusCode: 401);
    var deepLink = $"ockto://session/{Interlocked.Increment(ref sessions)}?reference={Uri.EscapeDataString((string)body!["Id"]!)}"
        + $"&returnUrl={Uri.EscapeDataString((string?)body["FullReturnURL"] ?? "")}&returnText={Uri.EscapeDataString((string?)body["ButtonTextReturnURL"] ?? "")}"
        + ((string?)body["TestCase"] is { } testCase ? "&testCase=" + Uri.EscapeDataString(testCase) : "");
    var qrCode = Encoding.UTF8.GetBytes(deepLink).Select(b => (int)b).ToArray();
    return Results.Json(new { Result = new { DeepLinkUrl = deepLink, QrCode = qrCode, HasError = false, ResultMessage = "" } });
});

app.MapPost("/V2/GetOcktoData", async (HttpRequest request) =>
{
    if (!tokens.ContainsKey(request.Headers["CordFinance-Auth-Token"].ToString())) return Results.Text("Unknown token", statusCode: 401);
    var body = JsonNode.Parse(await new StreamReader(request.Body).ReadToEndAsync());
    var cdid = (string?)body?["ClientConsumerDataId"];
    var person = (string?)body?["DataRequestPersons"]?[0]?["ID"];
    if (string.IsNullOrEmpty(cdid) || string.IsNullOrEmpty(person)) return Results.Text("ClientConsumerDataId or person ID missing", statusCode: 400);
    if (!DateOnly.TryParseExact((string?)body!["DataRequestPersons"]![0]!["BirthDate"], "yyyy-MM-dd", out _)) return Results.Text("BirthDate is not YYYY-MM-DD", statusCode: 400);
    var documents = body!["RequestedDocuments"]!.AsArray().Select(d => new
    {
        Url = $"{url}/documents/{Uri.EscapeDataString(cdid)}/{Uri.EscapeDataString(person)}/{d}",
        Source = (string?)body["OdmSetName"],
        Type = (string?)d,
    });
    return Results.Json(new { ClientConsumerDataId = cdid, DocumentUrls = documents });
});

app.MapPost("/V2/GetDataSourceAvailabilityWithOcktoType", async (HttpRequest request) =>
{
    if (!tokens.ContainsKey(request.Headers["CordFinance-Auth-Token"].ToString())) return Results.Text("Unknown token", statusCode: 401);
    var body = JsonNode.Parse(await new StreamReader(request.Body).ReadToEndAsync());
    var psd2 = (bool?)body?["Psd2InfoIncluded"] == true;
    var sources = psd2 ? new[] { "IDIN", "IKB", "PSD2" } : new[] { "IDIN", "IKB" };
    return Results.Json(new { Result = new { OcktoType = (string?)body?["OcktoType"], Datasources = sources.Select(s => new { Datasource = s, Available = true }) }, HasError = false, ResultMessage = "" });
});

app.Run();

// Reads the body and checks its Digest header and the Authorization signature over the signed
// headers; answers the parsed body, or why the request is refused.
async Task<(JsonNode? body, string? error)> ReadSigned(HttpRequest request)
{
    var text = await new StreamReader(request.Body, Encoding.UTF8).ReadToEndAsync();
    try
    {
        var digest = request.Headers["Digest"].ToString().Split('=', 2);
        using (var hash = HttpSignatureHelpers.GetHashAlgorithmFromDigest(digest[0]))
        {
            if (digest.Length < 2 || digest[1] != Convert.ToBase64String(hash.ComputeHash(Encoding.UTF8.GetBytes(text))))
                return (null, "Digest does not match the body");
        }
        var signature = new HttpSignature(request.Headers.Authorization.ToString());
        var names = signature.Headers.Split(' ');
        if (!names.Contains("(request-target)") || !names.Contains("digest")) return (null, "Signature must cover (request-target) and digest");
        var signed = new StringBuilder();
        foreach (var name in names)
        {
            var value = name == "(request-target)" ? request.Method.ToUpperInvariant() + " " + request.Path : request.Headers[name].ToString();
            signed.Append($"{name}: {value}\n");
        }
        if (!publicKey.VerifyData(Encoding.UTF8.GetBytes(signed.ToString()), Convert.FromBase64String(signature.Signature),
                HttpSignatureHelpers.GetHashAlgorithmName(signature.Algorithm), RSASignaturePadding.Pkcs1))
            return (null, "Signature does not verify");
        return (JsonNode.Parse(text), null);
    }
    catch (Exception e)
    {
        return (null, "Bad signed request: " + e.Message);
    }
}
