// Stand-in for the lender's token service and credit-request service that 006_part posts to
// (the real ones can't be had here). Listens on 127.0.0.1 only.
//   POST /token            JSON {client_id, client_secret, audience, grant_type}: 201 with a fresh
//                          access_token when client_id/client_secret match the pair given at start
//                          (--ClientId, --ClientSecret), else 401.
//   POST /credit-requests  only with "Authorization: Bearer <a token issued here>" (else 401);
//                          202 for a document holding what a request needs, else 422
//                          {type:"validation_errors", errors:[{message}]} naming each missing field.
// Start: dotnet CreditRequests.dll --urls http://127.0.0.1:5103 --ClientId broker --ClientSecret s3cret
using System.Collections.Concurrent;
using System.Text.Json.Nodes;

var builder = WebApplication.CreateBuilder(args);
builder.WebHost.UseUrls(builder.Configuration["urls"] ?? "http://127.0.0.1:5103");
var app = builder.Build();
var clientId = app.Configuration["ClientId"] ?? "broker";
var clientSecret = app.Configuration["ClientSecret"] ?? "s3cret";
var issued = new ConcurrentDictionary<string, byte>();

app.MapPost("/token", async (HttpRequest request) =>
{
    var body = await JsonNode.ParseAsync(request.Body) as JsonObject;
    if ((string?)body?["client_id"] != clientId || (string?)body?["client_secret"] != clientSecret)
        return Results.Json(new { error = "invalid_client" }, statusCode: 401);
    var token = Guid.NewGuid().ToString("N");
    issued.TryAdd(token, 0);
    return Results.Json(new { access_token = token, expires_in = 3600, token_type = "Bearer" }, statusCode: 201);
});

app.MapPost("/credit-requests", async (HttpRequest request) =>
{
    var auth = request.Headers.Authorization.ToString();
    if (!auth.StartsWith("Bearer ") || !issued.ContainsKey(auth["Bearer ".Length..]))
        return Results.Json(new { type = "unauthorized", errors = new[] { new { message = "unknown or missing bearer token" } } }, statusCode: 401);

    var doc = await JsonNode.ParseAsync(request.Body) as JsonObject;
    var missing = new List<string>();
    void Need(string path, bool present) { if (!present) missing.Add(path + " is missing"); }
    static bool Text(JsonNode? n) => n is JsonValue v && v.TryGetValue<string>(out var s) && s.Trim() != "";
    static bool Positive(JsonNode? n) => n is JsonValue v && v.TryGetValue<decimal>(out var d) && d > 0;

    var header = doc?["header"];
    Need("header.requestId", Text(header?["requestId"]));
    Need("header.brokerId", Text(header?["brokerId"]));
    Need("header.requestDate", Text(header?["requestDate"]));
    var applicant = doc?["applicant"];
    Need("applicant.incomes", applicant?["incomes"] is JsonArray incomes && incomes.Count > 0);
    Need("applicant.totalNettMonthlyIncome", Positive(applicant?["totalNettMonthlyIncome"]));
    var vehicle = doc?["vehicle"];
    Need("vehicle.licensePlate or vehicle.vinNumber", Text(vehicle?["licensePlate"]) || Text(vehicle?["vinNumber"]));
    Need("vehicle.purchasePrice", Positive(vehicle?["purchasePrice"]));
    var offer = doc?["offer"];
    Need("offer.LoanAmount", Positive(offer?["LoanAmount"]));
    Need("offer.DurationMonths", Positive(offer?["DurationMonths"]));

    if (missing.Count > 0)
        return Results.Json(new { type = "validation_errors", errors = missing.Select(m => new { message = m }) }, statusCode: 422);
    return Results.Json(new { requestId = (string?)header!["requestId"], status = "accepted" }, statusCode: 202);
});

app.Run();
