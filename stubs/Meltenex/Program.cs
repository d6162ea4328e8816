// Stand-in for the Meltenex lender service that 009_Meltenex's ApiClient calls (it can't be had here).
// Listens on 127.0.0.1 only: dotnet MeltenexService.dll --user U --password P [--port 5104]
//   POST api/Application      application → new applicationNumber (400 naming what the request lacks)
//   GET  api/Application/{n}  status of the documents a known application needs
//   POST api/Document         documents for a known application → AllDocumentsAreOK from what was sent
// Every call needs the Basic credentials given at start (else 401). Applications live in memory only.
using System.Collections.Concurrent;
using System.Text;
using System.Text.Json;

var builder = WebApplication.CreateBuilder(args);
builder.WebHost.UseUrls("http://127.0.0.1:" + (builder.Configuration["port"] ?? "5104"));
builder.Services.ConfigureHttpJsonOptions(o => o.SerializerOptions.PropertyNamingPolicy = null);
var app = builder.Build();
var expected = "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(app.Configuration["user"] + ":" + app.Configuration["password"]));
var applications = new ConcurrentDictionary<string, List<DocType>>();
var next = 1000;

app.Use(async (ctx, nextStep) =>
{
    if (ctx.Request.Headers.Authorization.ToString() == expected) { await nextStep(); return; }
    await Results.Json(new { statusCode = "401", statusCodeDescription = new[] { "Unauthorized" }, Errors = new[] { "User or password not accepted" } }, statusCode: 401).ExecuteAsync(ctx);
});

app.MapPost("/api/Application", (JsonElement body) =>
{
    var errors = new List<string>();
    var reference = Field(body, "salesChannel", "externalReference");
    if (string.IsNullOrEmpty(reference)) errors.Add("salesChannel.externalReference is missing");
    var applicants = body.TryGetProperty("consumerCustomerData", out var list) && list.ValueKind == JsonValueKind.Array ? list.EnumerateArray().ToList() : new();
    if (applicants.Count == 0) errors.Add("consumerCustomerData is missing");
    foreach (var a in applicants)
        foreach (var field in new[] { "ApplicantType", "lastName", "dateOfBirth" })
            if (string.IsNullOrEmpty(Field(a, field))) errors.Add($"consumerCustomerData.{field} is missing");
    if (string.IsNullOrEmpty(Field(body, "financeProductData", "product"))) errors.Add("financeProductData.product is missing");
    if (errors.Count > 0)
        return Results.Json(new { statusCode = "400", statusCodeDescription = new[] { "Bad Request" }, Errors = errors }, statusCode: 400);
    // Each applicant owes an identification document, and a payslip per income source given.
    var needed = new List<DocType>();
    foreach (var a in applicants)
    {
        var who = Field(a, "ApplicantType")!;
        needed.Add(new DocType(who, "Identification"));
        if (a.TryGetProperty("FinancialData", out var fin) && fin.TryGetProperty("IncomeSourceSpecificationList", out var inc)
            && inc.ValueKind == JsonValueKind.Array && inc.GetArrayLength() > 0)
            needed.Add(new DocType(who, "Payslip"));
    }
    var number = Interlocked.Increment(ref next).ToString();
    applications[number] = needed;
    return Results.Json(new { applicationNumber = number, statusCode = "201", statusCodeDescription = new[] { "Created: " + reference } }, statusCode: 201);
});

app.MapGet("/api/Application/{number}", (string number) =>
{
    if (!applications.TryGetValue(number, out var needed))
        return Results.Json(new { statusCode = "404", statusCodeDescription = new[] { "Not Found" }, Errors = new[] { $"Application {number} is unknown" } }, statusCode: 404);
    lock (needed)
        return Results.Json(new
        {
            DocumentInfoList = needed.Select(d => new
            {
                d.ApplicantType, d.DocumentType,
                DocumentTypeStatus = d.Received.Count > 0 ? "Received" : "Missing",
                DocumentList = d.Received.Select(n => new { DocumentName = n }),
            }),
            statusCode = "200", statusCodeDescription = new[] { "OK" },
        });
});

app.MapPost("/api/Document", (JsonElement body) =>
{
    var number = Field(body, "ApplicationNumber") ?? "";
    if (!applications.TryGetValue(number, out var needed))
        return Results.Json(new { Statuscode = "404", statusCodeDescription = new[] { "Not Found" }, Errors = new[] { $"Application {number} is unknown" }, AllDocumentsAreOK = false }, statusCode: 404);
    var messages = new List<string>();
    var docs = body.TryGetProperty("DocumentList", out var list) && list.ValueKind == JsonValueKind.Array ? list.EnumerateArray().ToList() : new();
    if (docs.Count == 0) messages.Add("DocumentList is empty");
    lock (needed)
        foreach (var d in docs)
        {
            var name = Field(d, "DocumentName") ?? "";
            var type = needed.FirstOrDefault(t => t.ApplicantType == Field(d, "ApplicantType") && t.DocumentType == Field(d, "DocumentType"));
            if (type == null) { messages.Add($"{name}: no {Field(d, "DocumentType")} is asked of {Field(d, "ApplicantType")}"); continue; }
            if (!new[] { "pdf", "jpg", "png" }.Contains(Field(d, "Extention")?.TrimStart('.').ToLowerInvariant())) { messages.Add($"{name}: extension {Field(d, "Extention")} is not accepted"); continue; }
            try { if (Convert.FromBase64String(Field(d, "DocumentFile") ?? "").Length == 0) throw new FormatException(); }
            catch (FormatException) { messages.Add($"{name}: DocumentFile is not Base64 content"); continue; }
            type.Received.Add(name);
        }
    return Results.Json(new { Statuscode = "200", statusCodeDescription = new[] { "OK" }, AllDocumentsAreOK = messages.Count == 0, ErrorMessageList = messages });
});

app.Run();

static string? Field(JsonElement e, params string[] names)
{
    foreach (var n in names)
        if (e.ValueKind != JsonValueKind.Object || !e.TryGetProperty(n, out e)) return null;
    return e.ValueKind == JsonValueKind.String ? e.GetString() : e.ValueKind == JsonValueKind.Null ? null : e.GetRawText();
}

record DocType(string ApplicantType, string DocumentType)
{
    public List<string> Received { get; } = new();
}
