/*
 * Body of POST /api/sessions; all four values go unchanged to OcktoClient.StartSession.
 */
namespace Fit.BronData.Models
{
    internal class StartBronDataRequest
    {
        public required string ExternalReference { get; set; }
        public required string ReturnUrl { get; set; }
        public required string ReturnUrlText { get; set; }
        public required bool IsTestMode { get; set; }
    }
}
