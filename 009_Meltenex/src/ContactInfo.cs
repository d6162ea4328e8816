/// <summary>
/// The service address, the Basic credentials and the extra value a client is created with.
/// </summary>
public sealed class ContactInfo
{
	public string Url;

	public string User;

	public string Password;

	public string Extra;
}
