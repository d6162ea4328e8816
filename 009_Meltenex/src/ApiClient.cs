/*
 * Sends Basic-authenticated requests to a remote REST service to create an application, query one
 * by reference and submit documents. Each public method builds a new RestClient from the stored
 * ContactInfo and serializes its input as JSON with null properties omitted. It runs the call
 * synchronously, writes log files when SettingsHost.Settings.Debug is on, and maps the HTTP status
 * to a typed result. The constructor sets the only shared state, the connection settings and the
 * daily log path, which every method reads.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;
using Newtonsoft.Json;
using RestSharp;
using LanneDor.Meltenex;
internal sealed class ApiClient
{
    /// <summary>
    /// Connection settings copied from the constructor arguments; every request method reads them
    /// for the base address and the credentials.
    /// </summary>
    private ContactInfo _Setting;
    /// <summary>
    /// Daily log file under LOG in the application base directory, named by year, month and day;
    /// the path is fixed at construction, so an instance kept past midnight keeps writing to the
    /// earlier day's file.
    /// </summary>
    private string log_file;
    public ApiClient(string url, string user, string password, string extra)
    {
        this.log_file = string.Format(AppDomain.CurrentDomain.BaseDirectory + "LOG\\{0}.log", DateTime.Today.ToString("yyyyMMdd"));
        this._Setting = new ContactInfo();
        this._Setting.Url = url;
        this._Setting.User = user;
        this._Setting.Password = password;
        this._Setting.Extra = extra;
    }
    /// <summary>
    /// Posts Aplicacion to api/Application. Bodies of 200, 201 and 4xx replies are deserialized,
    /// statuses 0 and 5xx add one message, and any other status returns the empty Response created
    /// first.
    /// </summary>
    public LanneDor.Meltenex.Response SendMeltenexRequest(MeltenexRequest Aplicacion)
    {
        LanneDor.Meltenex.Response result = new LanneDor.Meltenex.Response();
        // Sets TLS 1.2 process-wide through ServicePointManager, so it applies to other
        // connections in the process as well.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        string credentials = this._Setting.User + ":" + this._Setting.Password;
        // Basic authentication value: user "a" and password "b" give "a:b", which encodes to
        // "YTpi".
        string encoded = Convert.ToBase64String(Encoding.UTF8.GetBytes(credentials));
        RestClient restClient = new RestClient(this._Setting.Url);
        // The resource path is appended straight to Url, so Url has to end with "/" for the path
        // to form correctly.
        RestRequest restRequest = new RestRequest(this._Setting.Url + "api/Application", Method.POST);
        restRequest.AddHeader("Content-Type", "application/json");
        restRequest.AddHeader("Authorization", "Basic " + encoded);
        JsonSerializerSettings settings = new JsonSerializerSettings();
        // Null properties are left out of the JSON body rather than sent as null.
        settings.NullValueHandling = NullValueHandling.Ignore;
        restRequest.AddParameter("application/json", JsonConvert.SerializeObject(Aplicacion, settings), ParameterType.RequestBody);
        IRestResponse restResponse = restClient.Execute(restRequest);
        if (SettingsHost.Settings.Debug)
        {
            // In debug mode the body is saved under LOG_JSON and named by
            // salesChannel.externalReference, so a repeated reference overwrites the earlier file;
            // the LOG_JSON and LOG folders must already exist or the writes throw.
            string jsonPath = string.Format(AppDomain.CurrentDomain.BaseDirectory + "LOG_JSON\\{0}.json", Aplicacion.salesChannel.externalReference);
            File.WriteAllText(jsonPath, JsonConvert.SerializeObject(Aplicacion, settings));
            File.AppendAllText(this.log_file, Convert.ToString(DateTime.Now) + " Status Creación :" + restResponse.StatusCode.ToString() + " Detalle : " + restResponse.Content + Environment.NewLine);
        }
        HttpStatusCode statusCode = restResponse.StatusCode;
        if (statusCode != HttpStatusCode.OK && statusCode != HttpStatusCode.Created)
        {
            if ((int)statusCode >= 400 && (int)statusCode <= 499)
            {
                result = JsonConvert.DeserializeObject<LanneDor.Meltenex.Response>(restResponse.Content);
            }
            else if ((int)statusCode == 0)
            {
                // RestSharp reports status 0 when no HTTP response was received, such as on a
                // connection failure; the content is then not parsed.
                result.statusCodeDescription.Add("0. Comunicación exitosa, pero no pude obtener respuesta.");
            }
            else if ((int)statusCode >= 500 && (int)statusCode <= 599)
            {
                result.statusCodeDescription.Add("Error del servidor: " + restResponse.Content);
            }
        }
        else
        {
            result = JsonConvert.DeserializeObject<LanneDor.Meltenex.Response>(restResponse.Content);
        }
        return result;
    }
    /// <summary>
    /// Sends a GET to api/Application/ followed by reference, which is appended as given. Every
    /// outcome ends with statusCode holding the numeric HTTP code as text, for example 404 becomes
    /// "404".
    /// </summary>
    public DocumentStatusResponse QueryRecord(string reference)
    {
        DocumentStatusResponse result = new DocumentStatusResponse();
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        string credentials = this._Setting.User + ":" + this._Setting.Password;
        string encoded = Convert.ToBase64String(Encoding.UTF8.GetBytes(credentials));
        RestClient restClient = new RestClient(this._Setting.Url);
        RestRequest restRequest = new RestRequest(this._Setting.Url + "api/Application/" + reference, Method.GET);
        restRequest.AddHeader("Content-Type", "application/json");
        restRequest.AddHeader("Authorization", "Basic " + encoded);
        JsonSerializerSettings settings = new JsonSerializerSettings();
        settings.NullValueHandling = NullValueHandling.Ignore;
        IRestResponse restResponse = restClient.Execute(restRequest);
        if (SettingsHost.Settings.Debug)
        {
            File.AppendAllText(this.log_file, Convert.ToString(DateTime.Now) + " Status Consulta :" + restResponse.StatusCode.ToString() + " Detalle : " + restResponse.Content + Environment.NewLine);
        }
        HttpStatusCode statusCode = restResponse.StatusCode;
        if (statusCode == HttpStatusCode.OK || statusCode == HttpStatusCode.Created)
        {
            result = JsonConvert.DeserializeObject<DocumentStatusResponse>(restResponse.Content);
        }
        else if ((int)statusCode >= 400 && (int)statusCode <= 499)
        {
            // For error codes the body is parsed as JSON; if it deserializes to null, as with
            // empty content, the empty result created first is kept.
            result = JsonConvert.DeserializeObject<DocumentStatusResponse>(restResponse.Content) ?? result;
        }
        else if ((int)statusCode == 0)
        {
            result.statusCode = "0";
            result.statusCodeDescription.Add("0. Comunicación exitosa, pero no pude obtener respuesta.");
        }
        else if ((int)statusCode >= 500 && (int)statusCode <= 599)
        {
            result = JsonConvert.DeserializeObject<DocumentStatusResponse>(restResponse.Content) ?? result;
        }
        else
        {
            // Any code not handled above, such as 204 or 302, lands here.
            result.statusCodeDescription.Add("Respuesta no esperada del servicio.");
        }
        // Replaces any statusCode taken from the body or set in the 0 branch with the actual HTTP
        // code.
        result.statusCode = Conversions.ToString((int)restResponse.StatusCode);
        return result;
    }
    /// <summary>
    /// Posts submission to api/Document and maps the reply the way QueryRecord does, except that
    /// codes outside the handled ranges add no message and return an empty result that carries only
    /// their code.
    /// </summary>
    public ValidationResult SubmitApplication(DocumentSubmission submission)
    {
        ValidationResult result = new ValidationResult();
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        string credentials = this._Setting.User + ":" + this._Setting.Password;
        string encoded = Convert.ToBase64String(Encoding.UTF8.GetBytes(credentials));
        RestClient restClient = new RestClient(this._Setting.Url);
        RestRequest restRequest = new RestRequest(this._Setting.Url + "api/Document", Method.POST);
        restRequest.AddHeader("Content-Type", "application/json");
        restRequest.AddHeader("Authorization", "Basic " + encoded);
        JsonSerializerSettings settings = new JsonSerializerSettings();
        settings.NullValueHandling = NullValueHandling.Ignore;
        string body = JsonConvert.SerializeObject(submission, settings);
        restRequest.AddParameter("application/json", body, ParameterType.RequestBody);
        IRestResponse restResponse = restClient.Execute(restRequest);
        if (SettingsHost.Settings.Debug)
        {
            // The debug file name joins ApplicationNumber and the first DocumentId, so "A1" and 7
            // give "A1_7.json"; DocumentList must then hold at least one entry.
            string fileName = submission.ApplicationNumber + "_" + Conversions.ToString(submission.DocumentList[0].DocumentId);
            string jsonPath = string.Format(AppDomain.CurrentDomain.BaseDirectory + "LOG_JSON\\{0}.json", fileName);
            File.WriteAllText(jsonPath, body);
            File.AppendAllText(this.log_file, Convert.ToString(DateTime.Now) + " Status Creación :" + restResponse.StatusCode.ToString() + " Detalle : " + restResponse.Content + Environment.NewLine);
        }
        HttpStatusCode statusCode = restResponse.StatusCode;
        if (statusCode == HttpStatusCode.OK || statusCode == HttpStatusCode.Created)
        {
            result = JsonConvert.DeserializeObject<ValidationResult>(restResponse.Content);
        }
        else if ((int)statusCode >= 400 && (int)statusCode <= 499)
        {
            result = JsonConvert.DeserializeObject<ValidationResult>(restResponse.Content) ?? result;
        }
        else if ((int)statusCode == 0)
        {
            result.Statuscode = "0";
            result.statusCodeDescription.Add("0. Comunicación exitosa, pero no pude obtener respuesta.");
        }
        else if ((int)statusCode >= 500 && (int)statusCode <= 599)
        {
            result = JsonConvert.DeserializeObject<ValidationResult>(restResponse.Content) ?? result;
        }
        // Statuscode always ends as the HTTP code text, whatever the body contained.
        result.Statuscode = Conversions.ToString((int)restResponse.StatusCode);
        return result;
    }
}
