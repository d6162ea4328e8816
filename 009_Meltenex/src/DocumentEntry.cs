/// <summary>
/// Holds the name of one document inside a document type's list.
/// </summary>
public sealed class DocumentEntry
{
	public string DocumentName;
}
