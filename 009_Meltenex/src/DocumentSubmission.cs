/*
 * Pairs an application number with the list of documents sent for it.
 */
using System.Collections.Generic;

public sealed class DocumentSubmission
{
	public string ApplicationNumber;

	public List<DocumentInfo> DocumentList;
}
