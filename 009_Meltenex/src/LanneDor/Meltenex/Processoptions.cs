/*
 * Options for a request: which customer and intermediary notification emails to send, the request
 * type and the document handling; every option, including each send-email setting, is a string
 * rather than a bool.
 */
namespace LanneDor.Meltenex
{
	public class Processoptions
	{
		public string sendSelfServiceMail;

		public string sendCustomerConfirmationEmail;

		public string sendCustomerDocumentUploadEmail;

		public string sendIntermediaryConfirmationEmail;

		public string sendIntermediaryApplicationReminderEmail;

		public string sendIntermediaryDocumentUploadReminderEmail;

		public string sendCustomerMissingDocumentEmail;

		public string sendCustomerDocumentUploadReminderEmail;

		public string sendIntermediaryMissingDocumentEmail;

		public string RequestType;

		public string DocumentHandling;
	}
}
