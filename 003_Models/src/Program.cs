/*
 * Hosts a minimal web API that forwards three calls to OcktoClient: starting a session, fetching
 * data and reading datasource availability. Each handler builds its own Config from the
 * environment and a new client, so no state is shared between requests. Session results are
 * reshaped into BronDataResponse, while data and availability results are returned as the client
 * produces them.
 */
using Fit.BronData.Models;
using Fit.Fin.Ockto.Client;
using Fit.Fin.Ockto.Client.Models;

internal class Program
{
    private static void Main(string[] args)
    {
        WebApplicationBuilder builder = WebApplication.CreateBuilder(args);

        builder.Services.AddOpenApi();

        WebApplication webApplication = builder.Build();

        // The OpenAPI document is served only in the Development environment.
        if (webApplication.Environment.IsDevelopment())
        {
            webApplication.MapOpenApi();
        }

        webApplication.UseHttpsRedirection();

        webApplication
            .MapPost("/api/sessions", async (StartBronDataRequest request) =>
            {
                Config meinConfig = Config.FromEnvironment();
                OcktoClient ocktoClient = new OcktoClient(meinConfig);
                SessionResponse sessieResponse = await ocktoClient.StartSession(request.ExternalReference, request.ReturnUrl, request.ReturnUrlText, request.IsTestMode);

                // Null client fields become an empty string or empty array, so every required
                // property is set; a session with no QR code yields QrCode = [].
                return new BronDataResponse
                {
                    DeepLinkUrl = sessieResponse.DeepLinkUrl ?? "",
                    QrCode = sessieResponse.QrCode ?? [],
                    HasError = sessieResponse.HasError,
                    ErrorMessage = sessieResponse.ErrorMessage ?? "",
                };
            })
            .WithName("StartBronDataSession");

        webApplication
            .MapPost("/api/data", async (DataRequest dataRequest) =>
            {
                Config meinConfig = Config.FromEnvironment();
                OcktoClient ocktoClient = new OcktoClient(meinConfig);
                return await ocktoClient.GetData(dataRequest.CDID, dataRequest.ID);
            })
            .WithName("GetData");

        webApplication
            .MapGet("/api/availability", async () =>
            {
                Config meinConfig = Config.FromEnvironment();
                OcktoClient ocktoClient = new OcktoClient(meinConfig);
                return await ocktoClient.GetDatasourceAvailabilities();
            });

        webApplication.Run();
    }
}

internal record BronDataResponse
{
    public required string DeepLinkUrl { get; set; }
    /// <summary>
    /// System.Text.Json writes this byte array as a base64 string in the JSON reply.
    /// </summary>
    public required byte[] QrCode { get; set; }
    public bool HasError { get; set; }
    public required string ErrorMessage { get; set; }
}
