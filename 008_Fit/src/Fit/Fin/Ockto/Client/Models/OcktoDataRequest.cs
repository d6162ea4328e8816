/*
 * Request body for the GetOcktoData call, built by OcktoRequestBuilder.MakeOcktoDataRequest and
 * posted by OcktoClient.GetData.
 */
using System.Text.Json;
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models;

public class OcktoDataRequest
{
    [JsonPropertyName("ClientConsumerDataId")]
    public required string ClientConsumerDataId { get; set; }
    /// <summary>
    /// The required modifier only forces a value at construction; an empty list is still accepted
    /// and is written as [].
    /// </summary>
    [JsonPropertyName("DataRequestPersons")]
    public required List<DataRequestPerson> DataRequestPersons { get; set; }
    [JsonPropertyName("DataRequestReason")]
    public required string DataRequestReason { get; set; }
    [JsonPropertyName("OdmSetName")]
    public required string OdmSetName { get; set; }
    [JsonPropertyName("OdmVersion")]
    public required string OdmVersion { get; set; }
    [JsonPropertyName("RequestedDocuments")]
    public required List<string> RequestedDocuments { get; set; }

    /// <summary>
    /// Output is indented; the camel-case enum converter has no effect because no property here, or
    /// in DataRequestPerson, is an enum.
    /// </summary>
    public string ToJson() {
        var options = new JsonSerializerOptions
        {
            WriteIndented = true,
            Converters =
                {
                    new JsonStringEnumConverter(JsonNamingPolicy.CamelCase)
                }
        };
        return JsonSerializer.Serialize(this, options); }
}
