using System.Text.Json;
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models;

public class DatasourceOptions
{
    [JsonPropertyName("IdinAllowEIDV")]
    public required bool IdinAllowEIDV { get; set; }

    /// <summary>
    /// Number of years that the KBH should retrieve
    /// </summary>
    [JsonPropertyName("IkbNumberOfYears")]
    public required int IkbNumberOfYears { get; set; }
}

public class Psd2
{
    /// <summary>
    /// Number of months for PSD2 transactions
    /// </summary>
    [JsonPropertyName("AmountOfMonths")]
    public required int AmountOfMonths { get; set; }

    /// <summary>
    /// Empty list will request all categories. 
    /// A list containing the following values is possible, this represents all possible PSD2 categories:
    /// AG, BZ, HA, IN, KK, KN, LA, MB, ME, SP, SZ, TV, UI, WL, WO, AND
    /// </summary>
    [JsonPropertyName("Categories")]
    public required List<string> Categories { get; set; }
}

public class StartOcktoSessionRequest
{
    [JsonPropertyName("CSVFileRequired")]
    public required bool CsvFileRequired { get; set; }

    [JsonPropertyName("CmdVersion")]
    public required string CmdVersion { get; set; }
    
    [JsonPropertyName("ConsentCode")]
    public required string ConsentCode { get; set; }

    [JsonPropertyName("ConsentDurationInDays")]
    public required int ConsentDurationInDays { get; set; }

    [JsonPropertyName("DatasourceOptions")]
    public required DatasourceOptions DatasourceOptions { get; set; }

    /// <summary>
    /// If the parter itself is disabled
    /// </summary>
    [JsonPropertyName("DisabledPartner")]
    public required bool DisabledPartner { get; set; }

    [JsonPropertyName("Id")]
    public required string Id { get; set; }

    [JsonPropertyName("Mobile2Mobile")]
    public required bool Mobile2Mobile { get; set; }

    
    ///<summary>
    /// Return URL for when users are done
    ///</summary>
    [JsonPropertyName("FullReturnURL")]
    public required string FullReturnURL { get; set; }

    ///<summary>
    /// Text for the "return" button
    ///</summary>
    [JsonPropertyName("ButtonTextReturnURL")]
    public required string ButtonTextReturnURL { get; set; }

    [JsonPropertyName("OcktoType")]
    public required string OcktoType { get; set; }

    [JsonPropertyName("OdmSetName")]
    public required string OdmSetName { get; set; }
    

    [JsonPropertyName("PSD2SpreadsheetRequired")]
    public required bool Psd2SpreadsheetRequired { get; set; }

    [JsonPropertyName("Provider")]
    public required string Provider { get; set; }

    [JsonPropertyName("Psd2")]
    public required Psd2 Psd2 { get; set; }

    /// <summary>
    /// A lsit containing the following values is possible:
    /// IDIN, IKB, PSD2
    /// </summary>
    [JsonPropertyName("RequestedDocuments")]
    public required List<string> RequestedDocuments { get; set; }
    /// <summary>
    /// TestCase is omitted from the JSON when it is null.
    /// </summary>
    [JsonPropertyName("TestCase")]
    [JsonIgnore(Condition = JsonIgnoreCondition.WhenWritingNull)]
    public string? TestCaseId { get; set; }

    /// <summary>
    /// The bytes produced here are what the Digest header hashes, so the body must not be changed
    /// after serializing.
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
        
        return JsonSerializer.Serialize(this, options); 
    }
}
public class Result
{
    public string DeepLinkUrl { get; set; }
    /// <summary>
    /// The QR code comes as an int array and is turned into bytes one element at a time in
    /// StartSession.
    /// </summary>
    public int[] QrCode { get; set; }
    public bool HasError { get; set; }
    public string ResultMessage { get; set; }
}

public class StartOcktoSessionResponse
{
    public Result Result { get; set; }
}
