/*
 * Runs the registration program's non-public static Main in this process and checks the registry
 * it leaves behind. With no vendor key, nothing is written. Once the vendor key exists, the
 * extension subkey holds the exe as its default value, plus Config and Path. A trailing "D"
 * argument removes that subkey again.
 */
using System;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using Xunit;

public class RegisterTests
{
    /// <summary>
    /// On a 64-bit OS this is the Wow6432Node path; the test creates and deletes this key itself.
    /// </summary>
    static readonly string Pfu = Environment.Is64BitOperatingSystem ? @"SOFTWARE\Wow6432Node\PFU" : @"SOFTWARE\PFU";

    // A registry of this test process only (Mono's file-backed registry), so the machine's vendor
    // key and other test projects' keys are left alone.
    static RegisterTests()
    {
        // The process id keeps the registry folder of one test run apart from any other run going
        // at the same time.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "RegisterTests" + System.Diagnostics.Process.GetCurrentProcess().Id));
    }

    static void RunProgram(params string[] args)
    {
        var program = Assembly.Load("ScanSnapInterfaceRegisterExe").GetType("ScanSnapInterfaceRegisterExe.Program");
        // The args array is wrapped in an object[] because Main takes a single string[] parameter;
        // passing it bare would spread the strings over separate parameters.
        program.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { args });
    }

    [Fact]
    public void WritesTheExtensionKeyOnlyWhenTheVendorKeyExists()
    {
        string exe = Path.Combine(Path.GetTempPath(), "scan", "App.exe");
        // With false, a missing key raises no error, so each run starts without the vendor key.
        Registry.LocalMachine.DeleteSubKeyTree(Pfu, false);

        RunProgram("TestApp", exe, "/tmp/profile.ini");
        Assert.Null(Registry.LocalMachine.OpenSubKey(Pfu));

        Registry.LocalMachine.CreateSubKey(Pfu).Close();
        try
        {
            RunProgram("TestApp", exe, "/tmp/profile.ini");
            using (var key = Registry.LocalMachine.OpenSubKey(Pfu + @"\ScanSnap Extension\TestApp"))
            {
                Assert.Equal(exe, key.GetValue(""));
                Assert.Equal("/tmp/profile.ini", key.GetValue("Config"));
                Assert.Equal(Path.GetDirectoryName(exe), key.GetValue("Path"));
            }

            RunProgram("TestApp", exe, "/tmp/profile.ini", "D");
            Assert.Null(Registry.LocalMachine.OpenSubKey(Pfu + @"\ScanSnap Extension\TestApp"));
        }
        finally
        {
            Registry.LocalMachine.DeleteSubKeyTree(Pfu, false);
            // Deletes the whole per-process registry folder, including every key this test wrote.
            Directory.Delete(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), true);
        }
    }
}
