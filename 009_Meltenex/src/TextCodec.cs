/*
 * Provides two pairs of reversible text transforms. EncodeText and DecodeText swap characters
 * between a plain alphabet and one of nine cipher alphabets, picked from the character's position
 * and line count; carriage returns and characters that are not in the alphabet stay as they are.
 * EncodeText also wraps its output in two table strings, which DecodeText strips.
 * EncodeNumericText turns each character into a number built from its code, its position, the code
 * of the character before it and a fixed offset, and DecodeNumericText undoes this in order; both
 * numeric methods return an empty string on any exception.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

public sealed class TextCodec
{
	public static string EncodeText(string input)
	{
		string result = string.Empty;
		string plainAlphabet = StringTable.cs(1989665117);
		// Slot 0 is never used, because the index formula below only gives values from 1 to 9.
		string[] cipherAlphabets = new string[11];
		cipherAlphabets[1] = StringTable.cs(1989665068);
		cipherAlphabets[2] = StringTable.cs(1989665267);
		cipherAlphabets[3] = StringTable.cs(1989664834);
		cipherAlphabets[4] = StringTable.cs(1989664785);
		cipherAlphabets[5] = StringTable.cs(1989664992);
		cipherAlphabets[6] = StringTable.cs(1989664951);
		cipherAlphabets[7] = StringTable.cs(1989666566);
		cipherAlphabets[8] = StringTable.cs(1989666773);
		cipherAlphabets[9] = StringTable.cs(1989666724);
		cipherAlphabets[10] = StringTable.cs(1989666411);
		// Counts the carriage returns seen so far, so the table choice shifts on each new line;
		// DecodeText counts the same way, so the two mappings stay in step.
		int lineNumber = 1;
		int length = input.Length;
		for (int position = 1; position <= length; position++)
		{
			string character = input.Substring(position - 1, 1);
			int charCode = Strings.Asc(character);
			if (charCode != 13)
			{
				// Only codes 44 to 122, the space and the apostrophe are looked up; any other
				// character passes through unchanged.
				if ((charCode >= 44 && charCode <= 122) || charCode == 32 || charCode == 39)
				{
					int tableIndex = (position + lineNumber * 17) % 9 + 1;
					int alphabetIndex = plainAlphabet.IndexOf(character) + 1;
					// A character missing from the plain alphabet gets IndexOf -1, so
					// alphabetIndex is 0 and the character is kept.
					if (alphabetIndex > 0)
					{
						character = cipherAlphabets[tableIndex].Substring(alphabetIndex - 1, 1);
					}
				}
				result += character;
			}
			else
			{
				lineNumber++;
				result += character;
			}
		}
		// The wrapper is added after the loop, so it does not shift the positions used to pick
		// tables.
		result = StringTable.cs(1989666362) + result + StringTable.cs(1989666498);
		return result;
	}

	public static string DecodeText(string input)
	{
		string result = string.Empty;
		string plainAlphabet = StringTable.cs(1989665117);
		string[] cipherAlphabets = new string[11];
		cipherAlphabets[1] = StringTable.cs(1989665068);
		cipherAlphabets[2] = StringTable.cs(1989665267);
		cipherAlphabets[3] = StringTable.cs(1989664834);
		cipherAlphabets[4] = StringTable.cs(1989664785);
		cipherAlphabets[5] = StringTable.cs(1989664992);
		cipherAlphabets[6] = StringTable.cs(1989664951);
		cipherAlphabets[7] = StringTable.cs(1989666566);
		cipherAlphabets[8] = StringTable.cs(1989666773);
		cipherAlphabets[9] = StringTable.cs(1989666724);
		cipherAlphabets[10] = StringTable.cs(1989666411);
		// Drops one character from each end; this undoes the wrapping only if each wrapper string
		// is one character long, and an input shorter than two characters throws.
		input = input.Substring(1, input.Length - 2);
		int lineNumber = 1;
		int length = input.Length;
		for (int position = 1; position <= length; position++)
		{
			string character = input.Substring(position - 1, 1);
			int charCode = Strings.Asc(character);
			if (charCode != 13)
			{
				if ((charCode >= 44 && charCode <= 122) || charCode == 32 || charCode == 39)
				{
					int tableIndex = (position + lineNumber * 17) % 9 + 1;
					// Reverses the lookup; this inverts EncodeText only when each cipher alphabet
					// holds distinct characters that line up with the plain alphabet and fall
					// within the range checked above.
					int alphabetIndex = cipherAlphabets[tableIndex].IndexOf(character) + 1;
					if (alphabetIndex > 0)
					{
						character = plainAlphabet.Substring(alphabetIndex - 1, 1);
					}
				}
				result += character;
			}
			else
			{
				lineNumber++;
				result += character;
			}
		}
		return result;
	}

	public static string DecodeNumericText(string input)
	{
		int counter = 0;
		int previousCode = 0;
		string result = string.Empty;
		try
		{
			// The first three characters hold the offset that EncodeNumericText wrote, and the
			// rest is read in groups of three characters.
			int offset = Conversions.ToInteger(input.Substring(0, 3));
			int length = input.Length;
			for (int position = 4; position <= length; position += 3)
			{
				string group = input.Substring(position - 1, 3);
				counter++;
				// Takes away the same position term, previous code and offset that the encoder
				// added; counter plays the role of the encoder's position. A group that is not a
				// number throws, and the method then returns an empty string.
				int code = Conversions.ToInteger(StringTable.cs(1989666506) + group) - counter % 18 * 21 - previousCode - offset;
				result += Conversions.ToString(Strings.Chr(code));
				previousCode = code;
			}
			return result;
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			result = string.Empty;
			ProjectData.ClearProjectError();
			return result;
		}
	}

	public static string EncodeNumericText(string input)
	{
		int previousCode = 0;
		string result = string.Empty;
		try
		{
			// The offset is written first, so the decoder can read it back from the first three
			// characters.
			int offset = 147;
			result = offset.ToString();
			int length = input.Length;
			for (int position = 1; position <= length; position++)
			{
				int code = Strings.Asc(input.Substring(position - 1, 1));
				// Example: 'A' (65) at position 1, with no character before it, gives 65 + 21 + 0
				// + 147 = 233.
				result += (code + position % 18 * 21 + previousCode + offset).ToString(StringTable.cs(1989666515));
				// Because of this chaining, a group can be decoded only after the group before it.
				previousCode = code;
			}
			return result;
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			result = string.Empty;
			ProjectData.ClearProjectError();
			return result;
		}
	}
}
