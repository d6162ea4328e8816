/*
 * StartSession returns this to callers: the deep link, the QR image as bytes and the error state.
 */
namespace Fit.Fin.Ockto.Client.Models;

public class SessionResponse {
    public string DeepLinkUrl { get; set; }
    public byte[] QrCode { get; set; }
    public required bool HasError { get; set; }
    public string ErrorMessage { get; set; }

    public override string ToString()
    {
        return "{\"DeepLinkUrl\": \"" + DeepLinkUrl + "\"}";
    }
    

}
