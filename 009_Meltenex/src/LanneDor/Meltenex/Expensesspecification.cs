/*
 * Monthly costs for an applicant: housing, alimony, insurance, day care and study debt as
 * decimals, plus whether children live at home.
 */
namespace LanneDor.Meltenex
{
	public class Expensesspecification
	{
		public string housingType;

		public decimal housingExpenses;

		public bool residentChildren;

		public decimal alimonyExpenses;

		public decimal LifeInsurance;

		public decimal DayCareCosts;

		public decimal StudyTotalDebt;

		public decimal StudyDebtMonthlyTerm;
	}
}
