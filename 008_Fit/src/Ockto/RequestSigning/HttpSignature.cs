using System.Reflection;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.Text.RegularExpressions;

namespace Ockto.RequestSigning
{

    /// <summary>
    /// Represents a http signature and contains helpers for parsing http signatures to strings
    /// </summary>
    public class HttpSignature
    {
        /// <summary>
        /// Use the following string representations for the enums:
        ///      https://portal.ockto.nl/index.php/partners/dokumentatie-partners/authenticatie#signature_algorithm
        /// </summary>
        public SignatureAlgorithm Algorithm { set; get; }
         

        /// <summary>
        /// List of headers that were signed with the signature. Lowercase with spaces as a delimiter
        /// </summary>
        public string Headers { set; get; }
        
        /// <summary>
        /// base64 encoded string of the signature
        /// </summary>
        public string Signature { set; get; }


        /// <summary>
        /// Create the result from the authorization header of a request
        /// </summary>
        /// <param name="header"></param>
        public HttpSignature(string header)
        {
            
            // Splits on commas outside double quotes only, so a quoted value that contains a comma
            // stays whole. Each part is split at its first '=' only, because base64 values can end
            // in '='.
            var parameters = Regex.Split(header, "[,]{1}(?=(?:[^\"]*\"[^\"]*\")*(?![^\"]*\"))")
                .Select(x => x.Split(new[] { '=' }, 2))
                .ToDictionary(x => x[0].Trim().ToLowerInvariant(), x => x[1].Trim().Trim('"'), StringComparer.OrdinalIgnoreCase);

            // The algorithm, headers and signature keys are all required; a missing key throws
            // KeyNotFoundException.
            Algorithm = HttpSignatureHelpers.SignatureAlgorithmFromString(parameters["algorithm"]);
            Headers = parameters["headers"]; // docs says this is optional, but code disagrees!
            Signature = parameters["signature"];
        }

        /// <summary>
        /// Create a new result object.
        /// </summary>
        /// <param name="algorithm">The algoritm you should use to sign the resquest. Usually this is RSA-SHA256</param>
        /// <param name="headers">A string with all the headers that are signed, prepended by (request-target). Each header lowercase with one space as a delimiter</param>
        /// <param name="signature">The base64 encoded signature</param>
        public HttpSignature(SignatureAlgorithm algorithm, string headers, string signature)
        {
            Algorithm = algorithm;
            Headers = headers;
            Signature = signature;
        }

        /// <summary>
        /// Create a new result object by converting the algorithm string representation to the enum
        /// </summary>
        /// <param name="algorithm"></param>
        /// <param name="headers"></param>
        /// <param name="signature"></param>
        public HttpSignature(string algorithm, string headers, string signature)
        {
            Algorithm = HttpSignatureHelpers.SignatureAlgorithmFromString(algorithm);
            Headers = headers;
            Signature = signature;
        }

        /// <summary>
        /// Convert this class to the actual authorization header
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return $"algorithm=\"{HttpSignatureHelpers.SignatureAlgorithmToString(Algorithm)}\",headers=\"{Headers}\",signature=\"{Signature}\"";
        }
    }

    /// <summary>
    /// Helper functions for this class
    /// </summary>
    public static class HttpSignatureHelpers
    {
        /// <summary>
        /// Convert a signature algorithm enum to the correct string representation used in the authorization header
        /// </summary>
        /// <param name="algorithm"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static string SignatureAlgorithmToString(SignatureAlgorithm algorithm)
        {
            // Finds the enum member with the same name and reads its EnumMember value. A member
            // without that value throws.
            var attribute = typeof(SignatureAlgorithm).GetTypeInfo().DeclaredMembers.SingleOrDefault(x => x.Name == algorithm.ToString())?.GetCustomAttribute<EnumMemberAttribute>(false);
            if (!string.IsNullOrEmpty(attribute?.Value))
            {
                return attribute.Value;
            }

            throw new Exception("Invalid signature algorithm");
        }

        /// <summary>
        /// Convert a signature algorithm string from an authorization header to the enum
        /// </summary>
        /// <param name="algorithm"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static SignatureAlgorithm SignatureAlgorithmFromString(string algorithm)
        {

            // This is an exact, case-sensitive match on the EnumMember value. An unknown string
            // throws.
            var member = typeof(SignatureAlgorithm).GetTypeInfo().DeclaredMembers.SingleOrDefault(x => x.GetCustomAttribute<EnumMemberAttribute>(false)?.Value == algorithm);
            if (member != null)
            {
                return (SignatureAlgorithm)Enum.Parse(typeof(SignatureAlgorithm), member.Name);
            }

            throw new Exception("Not supported signature algorithm");
        }

        /// <summary>
        /// Returns the signature algorithm key as a string to use in the digest header
        /// </summary>
        /// <param name="algorithm"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static string GetDigestKey(SignatureAlgorithm algorithm)
        {
            // The returned key goes before "=" in the Digest header, for example
            // "SHA-256=<base64>".
            return algorithm switch
            {
                SignatureAlgorithm.RSASHA256 => "SHA-256",
                SignatureAlgorithm.RSASHA512 => "SHA-512",
                _ => throw new Exception("Not supported signature algorithm"),
            };
        }

        /// <summary>
        /// Returns the hash algorithm from a signature algorithm
        /// </summary>
        /// <param name="algorithm"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static HashAlgorithm GetHashAlgorithmFromDigest(string algorithm)
        {
            return algorithm switch
            {
                "SHA-256" => SHA256.Create(),
                "SHA-512" => SHA512.Create(),
                _ => throw new Exception("Not supported signature algorithm"),
            };
        }

        /// <summary>
        /// Returns the digest algorithm from a signature algorithm
        /// </summary>
        public static HashAlgorithm GetHashAlgorithm(SignatureAlgorithm algorithm)
        {
            // Both routes lead to the same hash types, so the digest and the signature always use
            // the same hash for one algorithm.
            return GetHashAlgorithm(GetHashAlgorithmName(algorithm));
        }

        /// <summary>
        /// Returns the digest algorithm from a signature algorithm
        /// </summary>
        /// <param name="algorithm"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static HashAlgorithm GetHashAlgorithm(HashAlgorithmName algorithm)
        {
            if (algorithm == HashAlgorithmName.SHA256)
            {
                return SHA256.Create();
            }

            if (algorithm == HashAlgorithmName.SHA512)
            {
                return SHA512.Create();
            }

            throw new Exception("Not supported signature algorithm");
        }

        /// <summary>
        /// Returns the digest algorithm name from a signature algorithm
        /// </summary>
        /// <param name="algorithm"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static HashAlgorithmName GetHashAlgorithmName(SignatureAlgorithm algorithm)
        {
            return algorithm switch
            {
                SignatureAlgorithm.RSASHA256 => HashAlgorithmName.SHA256,
                SignatureAlgorithm.RSASHA512 => HashAlgorithmName.SHA512,
                _ => throw new Exception("Not supported signature algorithm"),
            };
        }


    }
}
