/*
 * An applicant's monthly income figures, net and gross, and their benefits, all kept as decimals.
 */
namespace LanneDor.Meltenex
{
	public class Incomespecification
	{
		public decimal netMonthlyIncome;

		public decimal additionalMonthlyIncome;

		public decimal companyGrossRevenue;

		public decimal ChildBenefit;

		public decimal HousingBenefit;

		public decimal grossMonthlyIncome;
	}
}
