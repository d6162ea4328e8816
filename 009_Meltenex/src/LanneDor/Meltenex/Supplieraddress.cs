/*
 * The supplier's postal address; it has the same fields as Address but is a separate type.
 */
namespace LanneDor.Meltenex
{
	public class Supplieraddress
	{
		public string streetName;

		public string houseNumber;

		public string houseNumberExtra;

		public string zipCode;

		public string place;

		public string region;

		public string country;
	}
}
