/*
 * How the customer pays: a bank account and a payment method.
 */
namespace LanneDor.Meltenex
{
	public class Paymentdata
	{
		public string BankAccount;

		public string PaymentMethod;
	}
}
