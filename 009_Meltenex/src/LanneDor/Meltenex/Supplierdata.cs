/*
 * The supplier on a request: id, name, address, contact details, website and its own salesperson.
 */
namespace LanneDor.Meltenex
{
	public class Supplierdata
	{
		public string supplierId;

		public string supplierName;

		public Supplieraddress supplierAddress;

		public string supplierEmail;

		public string supplierWebsiteURL;

		public string supplierPhoneNumber;

		public Suppliersalespersondata salesPersonData;
	}
}
