/// <summary>
/// A plain record with a long key, a short int code and two text values.
/// </summary>
public sealed class ReferenceRecord
{
	public long NumericKey;

	public int ShortCode;

	public string PrimaryText;

	public string SecondaryText;
}
