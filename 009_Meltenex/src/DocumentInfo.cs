/*
 * Describes one document in a submission; JsonIgnore keeps its size and checksum out of
 * Newtonsoft.Json output.
 */
using Newtonsoft.Json;

public sealed class DocumentInfo
{
	[JsonIgnore]
	public long SizeBytes;

	[JsonIgnore]
	public long ChecksumValue;

	public long DocumentId;

	public string DocumentName;

	public string DocumentType;

	public string ApplicantType;

	public string Extention;

	public string DocumentFile;
}
