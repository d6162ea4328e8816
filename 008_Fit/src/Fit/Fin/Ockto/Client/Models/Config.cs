/*
 * Builds the client settings from environment variables after Env.Load reads a .env file into the
 * environment. GetEnvVar treats an empty value the same as a missing one and throws an exception
 * naming the key. The first missing or empty variable stops construction, and the private-key path
 * is checked before any other variable is read.
 */
using System.Text.Json;
using System.Text.Json.Serialization;
using DotNetEnv;

namespace Fit.Fin.Ockto.Client.Models;

public class Config
{
    public required string apiBaseUrl { get; set; }
    public required string apiUser { get; set; }
    public required string apiPassword { get; set; }
    public required string apiProvider { get; set; }
    public required string sshPrivateKey { get; set; }

    protected static string GetEnvVar(string Key)
    {
        var Val = System.Environment.GetEnvironmentVariable(Key);
        if (string.IsNullOrEmpty(Val))
        {
            throw new Exception(Key + " not set");
        }
        return Val;
    }   

    public static Config FromEnvironment()
    {
        Env.Load();
        var pkeyFile = GetEnvVar("SSH_PRIVATE_KEY_FILE");
        // SSH_PRIVATE_KEY_FILE holds a path; sshPrivateKey stores the file's whole text, which
        // signing later parses as PEM.
        if (!File.Exists(pkeyFile))
        {
            throw new Exception("SSH_PRIVATE_KEY_FILE not found");
        }

        return new Config()
        {
            apiBaseUrl = GetEnvVar("API_BASE_URL"),
            apiUser = GetEnvVar("USERNAME"),
            apiPassword = GetEnvVar("PASSWORD"),
            apiProvider = GetEnvVar("PROVIDER"),
            sshPrivateKey = System.IO.File.ReadAllText(pkeyFile)
        };

    }
}
