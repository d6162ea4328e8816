/*
 * Builds the test environment. It writes a fresh RSA key pair to a temp folder, starts the Ockto
 * service process with the public key, and polls it until it answers HTTP. It then sets the
 * environment variables and creates the WebApplicationFactory. The variables must be set before
 * CreateClient starts the host, which reads them. Dispose stops the host and the process, then
 * deletes the keys.
 */
using System.Diagnostics;
using System.Security.Cryptography;
using Microsoft.AspNetCore.Mvc.Testing;

namespace Models.Tests;

/// <summary>
/// Starts the Ockto stand-in (stubs/Ockto) with a new key pair and hosts 003's Program in-process,
/// configured through the variables Config.FromEnvironment reads.
/// </summary>
public sealed class OcktoFixture : IDisposable
{
    public const string Url = "http://127.0.0.1:5101";
    public string KeyFile { get; }
    readonly string dir;
    public HttpClient Web { get; }
    readonly Process stub;
    readonly WebApplicationFactory<Program> web;

    public OcktoFixture()
    {
        dir = Directory.CreateTempSubdirectory("ockto").FullName;
        using var rsa = RSA.Create(2048);
        KeyFile = Path.Combine(dir, "private.pem");
        File.WriteAllText(KeyFile, rsa.ExportPkcs8PrivateKeyPem());
        File.WriteAllText(Path.Combine(dir, "public.pem"), rsa.ExportSubjectPublicKeyInfoPem());

        var root = AppContext.BaseDirectory;
        while (!File.Exists(Path.Combine(root, "Security.sln"))) root = Path.GetDirectoryName(root)!;
        stub = Process.Start("dotnet", [Path.Combine(root, "stubs/Ockto/bin/Debug/net10.0/Ockto.dll"), "--urls", Url,
            "--USERNAME", "broker", "--PASSWORD", "secret", "--PROVIDER", "fit", "--PUBLIC_KEY_FILE", Path.Combine(dir, "public.pem")]);
        using var probe = new HttpClient();
        // Up to 101 attempts about 100 ms apart; any HTTP answer, even 404, counts as ready. When
        // i reaches 100 the filter no longer catches, so the failure propagates.
        for (var i = 0; ; i++)
        {
            try { probe.GetAsync(Url).Wait(); break; }
            catch when (i < 100) { Thread.Sleep(100); }
        }

        Environment.SetEnvironmentVariable("API_BASE_URL", Url);
        Environment.SetEnvironmentVariable("USERNAME", "broker");
        Environment.SetEnvironmentVariable("PASSWORD", "secret");
        Environment.SetEnvironmentVariable("PROVIDER", "fit");
        Environment.SetEnvironmentVariable("SSH_PRIVATE_KEY_FILE", KeyFile);
        web = new WebApplicationFactory<Program>();
        Web = web.CreateClient();
    }

    public void Dispose()
    {
        web.Dispose();
        stub.Kill();
        stub.WaitForExit();
        // Recursive delete removes both PEM files with the folder.
        Directory.Delete(dir, true);
    }
}
