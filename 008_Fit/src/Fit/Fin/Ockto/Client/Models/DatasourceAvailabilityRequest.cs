/*
 * Request body for the data source availability call: an Ockto type and a PSD2 flag. ToJson writes
 * indented JSON; the enum converter changes nothing here because neither property is an enum.
 */
using System.Linq.Expressions;
using System.Text.Json;
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models
{
    internal class DatasourceAvailabilityRequest
    {
        [JsonPropertyName("OcktoType")]
        public string OcktoType { get; set; }

        [JsonPropertyName("Psd2InfoIncluded")]
        public required bool Psd2InfoIncluded { get; set; }

        public string ToJson() {
            var options = new JsonSerializerOptions
            {
                WriteIndented = true,
                Converters =
                    {
                        new JsonStringEnumConverter(JsonNamingPolicy.CamelCase)
                    }
            };
            return JsonSerializer.Serialize(this, options); 
        }
    }    
}
