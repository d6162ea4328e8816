using System.Runtime.Serialization;

namespace Ockto.RequestSigning;

/** Hashing algorithms supported by Ockto API */
public enum SignatureAlgorithm
{
    /// <summary>
    /// The EnumMember values give the serialized strings, so renaming members leaves the wire
    /// format unchanged.
    /// </summary>
    [EnumMember(Value = "rsa-sha256")] RSASHA256,
    [EnumMember(Value = "rsa-sha512")] RSASHA512,
}
