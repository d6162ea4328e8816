/*
 * Name, email and phone number of a supplier's salesperson.
 */
namespace LanneDor.Meltenex
{
	public class Suppliersalespersondata
	{
		public string salesPersonId;

		public string name;

		public string email;

		public string telephoneNumber;
	}
}
