using System.Security.Cryptography;
using System.Text;

namespace Ockto.RequestSigning
{
    /// <summary>
    /// Helps you create a HTTP signature for a request
    /// </summary>
    public class OcktoApi
    {
        /// <summary>
        /// Generates a digest for a request in base64
        /// </summary>
        /// <param name="algorithm"></param>
        /// <param name="body"></param>
        /// <returns>Base64 encoded string. Don't forget to prepend the algorithm's digest key!</returns>
        public static string GenerateDigest(SignatureAlgorithm algorithm, string body)
        {

            // The body is encoded as UTF-8 before hashing, so the digest matches the bytes
            // StringContent sends with UTF-8 encoding.
            using (var hash_algo = HttpSignatureHelpers.GetHashAlgorithm(algorithm))
            {
                // The hash object is disposed when the using block ends.
                return System.Convert.ToBase64String(hash_algo.ComputeHash(Encoding.UTF8.GetBytes(body)));
            }
        }

        /// <summary>
        /// Generates a http signature
        /// </summary>
        /// <param name="method">The HTTP method: GET, POST, etc</param>
        /// <param name="path">The path of the request. For instance /foo/bar</param>
        /// <param name="headers">A dictionary with all headers that will be signed. You need to build this yourself!</param>
        /// <param name="algorithm">The signature algorithm to be used</param>
        /// <param name="privateKey">Your PEM encoded RSA key as a string</param>
        /// <returns></returns>
        public static HttpSignature GenerateSignature(string method, string path, Dictionary<string, string> headers, SignatureAlgorithm algorithm, string privateKey)
        {
            // A SortedDictionary fixes the order of the signing string and the headers list, so
            // both always come out in the same key order.
            var allheaders = new SortedDictionary<string, string>();

            foreach (KeyValuePair<string, string> val in headers)
            {
                // Add throws on a duplicate key, so each header name may appear only once in the
                // input.
                allheaders.Add(val.Key, val.Value);
            }

            // The pseudo-header "(request-target)" holds the method in upper case, a space and the
            // path, for example "POST /V2/StartOcktoSession".
            allheaders.Add("(request-target)", method.ToUpper() + " " + path);            

            StringBuilder header_to_be_signed = new StringBuilder();
            foreach (KeyValuePair<string, string> val in allheaders)
            {
                // Each line is "name: value" followed by a newline, including the last line, and
                // only the name is lowercased.
                header_to_be_signed.Append($"{val.Key.ToLowerInvariant()}: {val.Value }\n");
            }

            using var rsa = RSA.Create();
            // The key must be PEM text that RSA.ImportFromPem accepts, otherwise this throws.
            rsa.ImportFromPem(privateKey.ToCharArray());

            using var hash_algo = HttpSignatureHelpers.GetHashAlgorithm(algorithm);
           

            // The hash is computed here and signed with SignHash, so the hash name passed below
            // must match the algorithm used for this hash.
            var signedData = hash_algo.ComputeHash(Encoding.UTF8.GetBytes(header_to_be_signed.ToString()));
            var signature = rsa.SignHash(signedData, HttpSignatureHelpers.GetHashAlgorithmName(algorithm), RSASignaturePadding.Pkcs1);

            // The headers list joins the sorted keys with single spaces, for example
            // "(request-target) date digest", in the same order as the signing string.
            return new HttpSignature(algorithm, allheaders.Keys.Aggregate((x, y) => x.ToLowerInvariant() + " " + y.ToLowerInvariant()), System.Convert.ToBase64String(signature));
        }
    }
}
