/*
 * One document entry: its URL, source and type.
 */
using System.Text.Json.Serialization;

namespace Fit.Fin.Ockto.Client.Models;

internal class Document {
    public string Url { get; set; }
    public string Source { get; set; }
    public string Type { get; set; }
}
