/*
 * Body bound from JSON for POST /api/data; the handler passes its CDID and ID on to
 * OcktoClient.GetData.
 */
namespace Fit.BronData.Models
{
    internal class DataRequest
    {
        public required string CDID { get; set; }
        public required string BirthDate { get; set; }
        public required string ID { get; set; }
        public required string Initials { get; set; }
        public required string SurName { get; set; }
        public List<string>? RequestedDocuments { get; set; }
    }
}
