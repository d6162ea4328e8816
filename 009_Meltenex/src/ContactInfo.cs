/// <summary>
/// Four-string record whose meaning is set only by the field order.
/// </summary>
public sealed class ContactInfo
{
	public string FirstValue;

	public string SecondValue;

	public string ThirdValue;

	public string FourthValue;
}
