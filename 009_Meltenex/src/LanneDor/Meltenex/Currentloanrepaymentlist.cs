/*
 * One existing loan that is being repaid: lender, contract number, outstanding balance and loan
 * type.
 */
namespace LanneDor.Meltenex
{
	public class Currentloanrepaymentlist
	{
		public string loanCompany;

		public int contractNumber;

		public decimal outstandingBalance;

		public string loanType;
	}
}
