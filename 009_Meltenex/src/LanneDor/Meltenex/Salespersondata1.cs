namespace LanneDor.Meltenex
{
	/// <summary>
	/// Same fields as Salespersondata, used for the supplier's salesperson.
	/// </summary>
	public class Salespersondata1
	{
		public string salesPersonId;

		public string name;

		public string email;

		public string telephoneNumber;
	}
}
