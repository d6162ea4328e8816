/*
 * A document status reply: documents grouped by type, a status code, descriptions and errors.
 */
using System.Collections.Generic;

public sealed class DocumentStatusResponse
{
	public List<DocumentTypeInfo> DocumentInfoList;

	public string statusCode;

	/// <summary>
	/// Starts as an empty list, so readers can add to it without a null check.
	/// </summary>
	public List<string> statusCodeDescription = new List<string>();

	public List<string> Errors;
}
