/*
 * The financed vehicle: most attributes, including motor power and production year, are strings,
 * while the used flag is a bool and the purchase price a decimal.
 */
namespace LanneDor.Meltenex
{
	public class Vehicledata
	{
		public string objectType;

		public string modelDescription;

		public string brandName;

		public string modelName;

		public string modelType;

		public string trimline;

		public string engineName;

		/// <summary>
		/// Read with motorPowerUnit, which gives the unit of this value.
		/// </summary>
		public string motorPower;

		public string motorPowerUnit;

		public string fuelType;

		public string exteriorColor;

		public string interiorColor;

		public string transmission;

		public string imageUrl;

		public string licensePlateNumber;

		public bool isUsed;

		public string productionYear;

		public decimal purchasePriceAmount;

		public string chassisNumber;
	}
}
