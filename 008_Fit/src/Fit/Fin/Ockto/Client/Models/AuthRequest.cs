/*
 * Holds the user name, password and provider that OcktoClient sends to the token endpoint, and
 * ToJson writes them under the JSON keys UserName, Password and Provider.
 */
using System.Text.Json;
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models
{
    public class AuthRequest
    {
        [JsonPropertyName("UserName")]
        public required string Username { get; set; }
        [JsonPropertyName("Password")]
        public required string Password { get; set; }
        [JsonPropertyName("Provider")]
        public required string Provider { get; set; }

        public string ToJson() { return JsonSerializer.Serialize(this); }

    }
}
