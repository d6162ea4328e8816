/*
 * Result of checking a submission's documents: a status code, descriptions, errors, an
 * all-documents-OK flag and a list of error messages.
 */
using System.Collections.Generic;

public sealed class ValidationResult
{
	public string Statuscode;

	public List<string> statusCodeDescription = new List<string>();

	public List<string> Errors;

	public bool AllDocumentsAreOK;

	public List<string> ErrorMessageList;
}
