using System;
using System.Collections.Generic;

namespace LanneDor.Meltenex
{
	/// <summary>
	/// Terms of the financed product: the installment, down payment, balloon, interest rate and
	/// totals as decimals, a duration with a separate unit string, existing loans to repay, and the
	/// quotation and request identifiers with a timestamp.
	/// </summary>
	public class Financeproductdata
	{
		public string product;

		/// <summary>
		/// Means nothing without durationUnit, which gives the unit it counts in.
		/// </summary>
		public long duration;

		public string durationUnit;

		public decimal monthlyInstallment;

		public decimal tradeInValue;

		public decimal downPayment;

		public decimal balloonPayment;

		public decimal debitInterestRate;

		public decimal totalInvestmentAmount;

		public decimal totalCreditAmount;

		public decimal currentLoanRepayment;

		public List<Currentloanrepaymentlist> currentLoanRepaymentList;

		public decimal totalAmountPayable;

		public long quotationId;

		public string quotationTemplateId;

		public DateTime quotationTimestamp;

		public string requestId;

		public string requestReference;

		public string tariffCode;

		public decimal commissionPercentage;
	}
}
