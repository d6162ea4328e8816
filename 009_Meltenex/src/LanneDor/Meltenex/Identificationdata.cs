/*
 * An identity document's type, description, number, expiry and country code, all kept as strings.
 */
namespace LanneDor.Meltenex
{
	public class Identificationdata
	{
		public string identificationType;

		public string identificationTypeDescription;

		public string identificationNumber;

		public string validTo;

		public string countryCode;
	}
}
