/*
 * Name, email and phone number of a dealer's salesperson.
 */
namespace LanneDor.Meltenex
{
	public class Salespersondata
	{
		public string salesPersonId;

		public string name;

		public string email;

		public string telephoneNumber;
	}
}
