using System.Collections.Generic;

namespace LanneDor.Meltenex
{
	/// <summary>
	/// Groups an applicant's income sources, income figures and expenses.
	/// </summary>
	public class Financialdata
	{
		public List<Incomesourcespecificationlist> IncomeSourceSpecificationList;

		public Incomespecification IncomeSpecification;

		public Expensesspecification ExpensesSpecification;
	}
}
