/*
 * The dealer on a request, with its id, name and salesperson.
 */
namespace LanneDor.Meltenex
{
	public class Dealerdata
	{
		public string dealerId;

		public string dealerName;

		public Salespersondata salesPersonData;
	}
}
