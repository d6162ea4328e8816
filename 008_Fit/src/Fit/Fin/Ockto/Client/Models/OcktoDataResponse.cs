/*
 * Holds a list of Document entries under the key DocumentUrls.
 */
namespace Fit.Fin.Ockto.Client.Models;

internal class OcktoDataResponse
{
    public List<Document> DocumentUrls { get; set; }
}
