/*
 * Identifies the sales channel by name, application, intermediary type, brand, code and external
 * reference.
 */
namespace LanneDor.Meltenex
{
	public class Saleschannel
	{
		public string name;

		public string applicationName;

		public string intermediairType;

		public string brandId;

		public string code;

		public string externalReference;
	}
}
