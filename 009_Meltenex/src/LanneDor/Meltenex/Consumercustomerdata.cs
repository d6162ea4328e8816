/*
 * One applicant's personal, contact and birth-name details, with nested objects for address,
 * finances and identification; dates and phone numbers are kept as plain strings.
 */
namespace LanneDor.Meltenex
{
	public class Consumercustomerdata
	{
		public string ApplicantType;

		public string contactId;

		public string gender;

		public string initials;

		public string firstName;

		public string infix;

		public string lastName;

		public string dateOfBirth;

		public string telephoneNumberInternationalAccessCode;

		public string telephoneNumber;

		public string email;

		public Address address;

		public string nationality;

		public string maritalStatus;

		public string infixAtBirth;

		public string lastNameAtBirth;

		public string companyId;

		public Financialdata FinancialData;

		public Identificationdata IdentificationData;
	}
}
