/*
 * Identifies the broker on a request by id, name, external number and email.
 */
namespace LanneDor.Meltenex
{
	public class Brokerdata
	{
		public string brokerId;

		public string brokerName;

		public string BrokerExternalNumber;

		public string brokerEmail;
	}
}
