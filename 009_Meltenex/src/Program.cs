/*
 * Builds an ApiClient from the first four arguments and runs the command named by the fifth,
 * reading a JSON file or a reference from the sixth. It prints the result as indented JSON. An
 * unknown command leaves result null, so "null" is printed.
 */
using System;
using System.IO;
using Newtonsoft.Json;
using LanneDor.Meltenex;

internal sealed class Program
{
	/// <summary>
	/// url user password extra, then send &lt;request.json&gt; | query &lt;reference&gt; | upload &lt;submission.json&gt;.
	/// </summary>
	public static void Main(string[] args)
	{
		ApiClient client = new ApiClient(args[0], args[1], args[2], args[3]);
		object result = null;
		switch (args[4])
		{
			case "send":
				result = client.SendMeltenexRequest(JsonConvert.DeserializeObject<MeltenexRequest>(File.ReadAllText(args[5])));
				break;
			case "query":
				result = client.QueryRecord(args[5]);
				break;
			case "upload":
				result = client.SubmitApplication(JsonConvert.DeserializeObject<DocumentSubmission>(File.ReadAllText(args[5])));
				break;
		}
		Console.WriteLine(JsonConvert.SerializeObject(result, Formatting.Indented));
	}
}
