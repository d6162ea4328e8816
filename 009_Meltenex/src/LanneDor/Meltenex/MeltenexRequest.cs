/*
 * Top-level request that groups the sales channel, a list of consumer customers, the vehicle,
 * finance product, dealer, supplier, broker, process options and payment data.
 */
using System.Collections.Generic;

namespace LanneDor.Meltenex
{
	public class MeltenexRequest
	{
		public Saleschannel salesChannel;

		public List<Consumercustomerdata> consumerCustomerData;

		public Vehicledata vehicleData;

		public Financeproductdata financeProductData;

		public Dealerdata dealerData;

		public Supplierdata supplierData;

		public Brokerdata brokerData;

		public Processoptions processOptions;

		public Paymentdata PaymentData;
	}
}
