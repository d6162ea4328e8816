// Stand-in for the Ralvavik lender's application service that 002_IxvoBex sends credit applications
// to (the real one can't be had here). Listens on 127.0.0.1 only; keeps applications in memory.
// Every call needs the headers apiKey and businessPartnerId given at start (--ApiKey,
// --BusinessPartnerId): else 401/403. Errors come as {errorResponseId, errors:[{code, message,
// involvedProperties}]}.
//   POST /api/applications               204 with a new id in the header applicationId when the
//                                        application holds what it needs, else 400 naming each gap
//   PUT  /api/applications/{id}          204 for a known id (404 unknown; 400 as above)
//   POST /api/applications/{id}/remarks  {text}: 204 and kept (404 unknown id, 400 without text)
//   GET  /api/applications/{id}          {id, updates, remarks} of what was received
// Start: dotnet Ralvavik.dll --urls http://127.0.0.1:5102 --ApiKey key-5102 --BusinessPartnerId BP77
using System.Collections.Concurrent;
using System.Text.Json.Nodes;

var builder = WebApplication.CreateBuilder(args);
builder.WebHost.UseUrls(builder.Configuration["urls"] ?? "http://127.0.0.1:5102");
var app = builder.Build();
var apiKey = app.Configuration["ApiKey"] ?? "key-5102";
var partnerId = app.Configuration["BusinessPartnerId"] ?? "BP77";
var applications = new ConcurrentDictionary<string, Received>();
var lastId = 700000;

IResult Error(int status, params (string code, string message, string property)[] errors) =>
    Results.Json(new
    {
        errorResponseId = Guid.NewGuid().ToString("N"),
        errors = errors.Select(e => new { e.code, e.message, involvedProperties = new[] { e.property } })
    }, statusCode: status);

IResult? Refused(HttpRequest request) =>
    request.Headers["apiKey"] != apiKey ? Error(401, ("UNAUTHORIZED", "apiKey is not valid", "apiKey"))
    : request.Headers["businessPartnerId"] != partnerId ? Error(403, ("FORBIDDEN", "unknown businessPartnerId", "businessPartnerId"))
    : null;

// What an application needs: each gap becomes one error naming the property.
(string, string, string)[] Gaps(JsonObject? doc)
{
    static bool Text(JsonNode? n) => n is JsonValue v && v.TryGetValue<string>(out var s) && s.Trim() != "";
    static bool Positive(JsonNode? n) => n is JsonValue v && v.TryGetValue<decimal>(out var d) && d > 0;
    var checks = new (string path, bool present)[]
    {
        ("creditDetails.productId", Text(doc?["creditDetails"]?["productId"])),
        ("creditDetails.totalLoanAmount.amount", Positive(doc?["creditDetails"]?["totalLoanAmount"]?["amount"])),
        ("primaryApplicant.personalDetails.lastName", Text(doc?["primaryApplicant"]?["personalDetails"]?["lastName"])),
        ("primaryApplicant.personalDetails.dateOfBirth", Text(doc?["primaryApplicant"]?["personalDetails"]?["dateOfBirth"])),
        ("primaryApplicant.mainAddress.postalCode", Text(doc?["primaryApplicant"]?["mainAddress"]?["postalCode"])),
        ("primaryApplicant.income", doc?["primaryApplicant"]?["income"] is JsonArray { Count: > 0 }),
    };
    return checks.Where(c => !c.present).Select(c => ("REQUIRED", c.path + " is required", c.path)).ToArray();
}

app.MapPost("/api/applications", async (HttpRequest request, HttpResponse response) =>
{
    if (Refused(request) is { } refused) return refused;
    var gaps = Gaps(await JsonNode.ParseAsync(request.Body) as JsonObject);
    if (gaps.Length > 0) return Error(400, gaps);
    var id = Interlocked.Increment(ref lastId).ToString();
    applications[id] = new Received();
    response.Headers["applicationId"] = id;
    return Results.NoContent();
});

app.MapPut("/api/applications/{id}", async (string id, HttpRequest request) =>
{
    if (Refused(request) is { } refused) return refused;
    if (!applications.TryGetValue(id, out var received)) return Error(404, ("NOT_FOUND", "unknown application " + id, "applicationId"));
    var gaps = Gaps(await JsonNode.ParseAsync(request.Body) as JsonObject);
    if (gaps.Length > 0) return Error(400, gaps);
    Interlocked.Increment(ref received.Updates);
    return Results.NoContent();
});

app.MapPost("/api/applications/{id}/remarks", async (string id, HttpRequest request) =>
{
    if (Refused(request) is { } refused) return refused;
    if (!applications.TryGetValue(id, out var received)) return Error(404, ("NOT_FOUND", "unknown application " + id, "applicationId"));
    var text = (await JsonNode.ParseAsync(request.Body))?["text"]?.GetValue<string>();
    if (string.IsNullOrWhiteSpace(text)) return Error(400, ("REQUIRED", "text is required", "text"));
    received.Remarks.Enqueue(text);
    return Results.NoContent();
});

app.MapGet("/api/applications/{id}", (string id, HttpRequest request) =>
    Refused(request) ?? (applications.TryGetValue(id, out var received)
        ? Results.Json(new { id, updates = received.Updates, remarks = received.Remarks.ToArray() })
        : Error(404, ("NOT_FOUND", "unknown application " + id, "applicationId"))));

app.Run();

class Received
{
    public int Updates;
    public ConcurrentQueue<string> Remarks = new();
}
