/*
 * Calls the Ockto HTTP API to check data source availability, start a session and fetch data. Two
 * schemes authenticate the calls: StartSession and GetJwtToken sign each request with an RSA HTTP
 * signature made from the configured PEM key. GetDatasourceAvailabilities and GetData first fetch
 * a JWT through GetJwtToken and send it in the CordFinance-Auth-Token header. Each call builds its
 * body through OcktoRequestBuilder and opens its own HttpClient. The Config given to the
 * constructor is the only shared state.
 */
using System.Net;
using System.Text.Json;
using Fit.Fin.Ockto.Client.Builders;
using Fit.Fin.Ockto.Client.Models;
using Ockto.RequestSigning;

namespace Fit.Fin.Ockto.Client;

public class OcktoClient 
{
    Config Config { get; set; }
    public OcktoClient(Config config)
    {
        Config = config;
    }

    /// <summary>
    /// Prints the endpoint, provider and user; the password is never printed, and the key appears
    /// only as asterisks, or as an empty line when missing.
    /// </summary>
    public void DisplayConfig()
    {        
        Console.WriteLine("Dumping configuration");
        Console.WriteLine("===============================");
        Console.WriteLine("Endpoint : " + Config.apiBaseUrl);
        Console.WriteLine("Provider : " + Config.apiProvider);
        Console.WriteLine("User     : " + Config.apiUser);
        Console.WriteLine("SSH Key  : ");
        Console.WriteLine(string.IsNullOrEmpty(Config.sshPrivateKey) ? "" : "********");
        Console.WriteLine("===============================");
        Console.WriteLine("");
    }

    /// <summary>
    /// Returns the raw response body whatever the status code, or an empty string if no response
    /// object comes back.
    /// </summary>
    public async Task<string> GetDatasourceAvailabilities()
    {
        string response = "";
        var body = OcktoRequestBuilder.
                        MakeDatasourceAvailabilityRequest("S", true)
                        .ToJson();

        // No token is cached, so every call makes two HTTP round trips.
        var token = await GetJwtToken();

        using (HttpClient client = new HttpClient())
        {
            // apiBaseUrl is joined with no separator, so a trailing slash in it gives a double
            // slash.
            var request = new HttpRequestMessage(HttpMethod.Post, Config.apiBaseUrl + "/V2/GetDataSourceAvailabilityWithOcktoType");
            request.Content = new StringContent(body, System.Text.Encoding.UTF8, "application/json");
            request.Headers.Add("Accept", "application/json");
            request.Headers.Add("CordFinance-Auth-Token", token);
            
            var httpResponse = await client.SendAsync(request);
            if (httpResponse != null)
            {
                response = await httpResponse.Content.ReadAsStringAsync();                
            }
        }
        return response;
    }

    /// <summary>
    /// Signs and posts a session-start body, then maps the nested Result onto a SessionResponse.
    /// </summary>
    public async Task<SessionResponse> StartSession(string externalReference, string retUrl, string retText, bool testMode)
    {
        var body = OcktoRequestBuilder.
                        MakeStartOcktoSessionRequest(
                            externalReference,
                            Config.apiProvider,
                             retUrl,
                              retText,
                              testMode)
                        .ToJson();

        // The digest key and the hash come from the same algorithm: for RSASHA256 the header reads
        // SHA-256= followed by the base64 SHA-256 of the UTF-8 body.
        var algo = SignatureAlgorithm.RSASHA256;
        var key = HttpSignatureHelpers.GetDigestKey(algo);
        // The digest covers this exact body string, which StringContent also sends as UTF-8;
        // changing one without the other breaks the match.
        var digest = OcktoApi.GenerateDigest(algo, body);
        // Starts as an error, so any reply that never reaches the QR branch reports failure.
        var response = new SessionResponse() { HasError = true };

        using (HttpClient client = new HttpClient())
        {
            var request = new HttpRequestMessage(HttpMethod.Post, Config.apiBaseUrl + "/V2/StartOcktoSession");
            request.Content = new StringContent(body, System.Text.Encoding.UTF8, "application/json");
            request.Headers.Add("Accept", "application/json");
            // UTC RFC 1123 date; it is added before signing so that it is among the signed
            // headers.
            request.Headers.Add("Date", DateTime.UtcNow.ToString("R"));
            request.Headers.Add("Digest", key + "=" + digest);            
            // Signs whatever is on request.Headers at this point (Accept, Date, Digest), taking
            // the first value of each, plus the request target "POST /V2/StartOcktoSession".
            // GenerateSignature sorts these, joins lower-cased "name: value" lines, hashes them
            // and RSA-signs with PKCS#1 padding. Headers added later are not covered, and this
            // path must match the one in the URL. TryAddWithoutValidation stores the value without
            // header parsing.
            request.Headers.TryAddWithoutValidation("Authorization", OcktoApi.GenerateSignature("POST", "/V2/StartOcktoSession", request.Headers.ToDictionary(x => x.Key, x => x.Value.First()), algo, Config.sshPrivateKey).ToString());


            var httpResponse = await client.SendAsync(request);
            var content = await httpResponse.Content.ReadAsStringAsync();
            if (content != null)
            {
                // Default options are case-sensitive, so the reply's property names must match
                // exactly; invalid or empty JSON throws.
                var responseJson = JsonSerializer.Deserialize<StartOcktoSessionResponse>(content);
                if (responseJson != null)
                {
                    var result = responseJson.Result;
                    if (result != null)
                    {
                        response.ErrorMessage = result.ResultMessage;
                        if (result.QrCode != null)
                        {
                            // Each int is cast to a byte, unchecked by default, so only 0 to 255
                            // survive intact: 137 stays 137, but 300 becomes 44.
                            int length = result.QrCode.Length;
                            byte[] converted = new byte[length];
                            for (int i = 0; i < length; i++)
                            {
                                converted[i] = (byte)(result.QrCode[i]);
                            }

                            // HasError, DeepLinkUrl and QrCode are set only when a QR array is
                            // present; otherwise only ErrorMessage is copied.
                            response.HasError = responseJson.Result.HasError;
                            response.DeepLinkUrl = responseJson.Result.DeepLinkUrl;
                            response.QrCode = converted;
                        }
                    }
                 }
              }
        }
        return response;        
    }

    /// <summary>
    /// Returns the body only on HTTP 200; any other status returns an empty string.
    /// </summary>
    public async Task<string> GetData(string cdid, string personId)
    {
        string result = "";
        var body = OcktoRequestBuilder.MakeOcktoDataRequest(cdid, personId).ToJson();

        var token = await GetJwtToken();

        using (HttpClient client = new HttpClient())
        {
            var request = new HttpRequestMessage(HttpMethod.Post, Config.apiBaseUrl + "/V2/GetOcktoData");
            request.Content = new StringContent(body, System.Text.Encoding.UTF8, "application/json");
            request.Headers.Add("Accept", "application/json");
            request.Headers.Add("CordFinance-Auth-Token", token);

            var httpResponse = await client.SendAsync(request);
            if (httpResponse != null)
            {
                if (httpResponse.StatusCode == HttpStatusCode.OK)
                {
                    result = await httpResponse.Content.ReadAsStringAsync();
                }   
            }
        }
        return result;

    }
    /// <summary>
    /// Serializes the credentials from Config as an AuthRequest.
    /// </summary>
    private string BuildAuthRequest()
    {
        return new AuthRequest()
                {
                    Username = Config.apiUser,
                    Password = Config.apiPassword,
                    Provider = Config.apiProvider,
                }.ToJson();
    }
    /// <summary>
    /// Uses the same signed-header scheme as StartSession and returns AuthResponse.Result without
    /// checking HasError or the status code, so it may return null if Result is absent.
    /// </summary>
    public async Task<string> GetJwtToken()
    {
        var body = BuildAuthRequest();

        var algo = SignatureAlgorithm.RSASHA256;
        var key = HttpSignatureHelpers.GetDigestKey(algo);
        var digest = OcktoApi.GenerateDigest(algo, body);
        
        using (HttpClient client = new HttpClient())
        {
            var request = new HttpRequestMessage(HttpMethod.Post, Config.apiBaseUrl + "/V2/GetTokenForUserNamePassword");
            request.Content = new StringContent(body, System.Text.Encoding.UTF8, "application/json");
            request.Headers.Add("Accept", "application/json");
            request.Headers.Add("Date", DateTime.UtcNow.ToString("R"));
            request.Headers.Add("Digest", key + "=" + digest);            
            request.Headers.TryAddWithoutValidation("Authorization", OcktoApi.GenerateSignature("POST", "/V2/GetTokenForUserNamePassword", request.Headers.ToDictionary(x => x.Key, x => x.Value.First()), algo, Config.sshPrivateKey).ToString());


            var httpResponse = await client.SendAsync(request);
            var content = await httpResponse.Content.ReadAsStringAsync();            
            var response = JsonSerializer.Deserialize<AuthResponse>(content);
            return response.Result;
        }          
    }
}
