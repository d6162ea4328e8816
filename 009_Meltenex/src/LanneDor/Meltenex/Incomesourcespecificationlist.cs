/*
 * One income source: its type, whether the contract is temporary, its dates, and employer or
 * company details with a KVK number.
 */
namespace LanneDor.Meltenex
{
	public class Incomesourcespecificationlist
	{
		public string IncomeSourceType;

		public bool isContractTemporary;

		public string EmployerName;

		public string EmployerPlace;

		public string incomeSourceStartDate;

		public string incomeSourceEndDate;

		public string CompanyName;

		public string CompanyPlace;

		public string CompanyKVKNumber;

		public string CompanyStartDate;
	}
}
