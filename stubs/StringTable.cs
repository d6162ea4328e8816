/// <summary>
/// Stand-in for 009_Meltenex's hidden string table: it decodes nothing and hands back the number's
/// own digits as text, so StringTable.cs(1989649935) gives "1989649935".
/// </summary>
internal sealed class StringTable
{
	public static string cs(int id)
	{
		return id.ToString();
	}
}
