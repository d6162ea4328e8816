/*
 * Receives the token endpoint's JSON reply; GetJwtToken returns its Result as the token.
 */
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models
{
    internal class AuthResponse
    {
        public string Result { get; set; }
        public bool? HasError { get; set; }
        public string ResultMessage { get; set; }
    }
}
