/*
 * A postal address with street, house number and extra, postcode, place, region and country, all
 * held as strings.
 */
namespace LanneDor.Meltenex
{
	public class Address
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
