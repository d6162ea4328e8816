/*
 * One required document type for an applicant: its status, title, description, comment and the
 * documents already entered.
 */
using System.Collections.Generic;

public sealed class DocumentTypeInfo
{
	public string ApplicantType;

	public string DocumentType;

	public string DocumentTypeStatus;

	public List<DocumentEntry> DocumentList;

	public string Comment;

	public string DocumentTitle;

	public string DocumentDescription;
}
