/*
 * Describes one person inside OcktoDataRequest.DataRequestPersons; SurName is written under the
 * JSON key "SureName".
 */
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models;

public class DataRequestPerson
{
    /// <summary>
    /// YYYY-MM-DD format
    /// </summary>
    [JsonPropertyName("BirthDate")]
    public required string BirthDate { get; set;}
    [JsonPropertyName("ID")]
    public required string ID { get; set; }
    [JsonPropertyName("Initials")]
    public required string Initials { get; set; }
    [JsonPropertyName("SureName")]
    public required string SurName { get; set; }

}
