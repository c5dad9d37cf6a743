using System;
using System.Diagnostics;
using System.IO;
using Microsoft.Win32;
using Xunit;

// Mono keeps HKLM under $MONO_REGISTRY_PATH/LocalMachine and reads that variable once per process,
// so every test here shares one temporary registry folder, set before the first registry call.
public class DeleteFloormapRegistryTests
{
    const string KeyName = @"SOFTWARE\Milabex\Floormap";
    static readonly string RegistryPath = Path.Combine(Path.GetTempPath(), "floormap-registry-" + Guid.NewGuid().ToString("N"));

    static DeleteFloormapRegistryTests()
    {
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", RegistryPath);
    }

    static bool KeyExists(string name)
    {
        using (var key = Registry.LocalMachine.OpenSubKey(name))
            return key != null;
    }

    static (int ExitCode, string Error) RunProgram()
    {
        var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DeleteFloormapRegistry.exe");
        var info = new ProcessStartInfo("mono", "\"" + exe + "\"")
        {
            UseShellExecute = false,
            RedirectStandardError = true,
            RedirectStandardOutput = true
        };
        info.EnvironmentVariables["MONO_REGISTRY_PATH"] = RegistryPath;
        using (var process = Process.Start(info))
        {
            process.StandardOutput.ReadToEnd();
            var error = process.StandardError.ReadToEnd();
            process.WaitForExit();
            return (process.ExitCode, error);
        }
    }

    static void CreateKey(bool withSubKey)
    {
        Registry.LocalMachine.DeleteSubKeyTree(KeyName, false);
        using (var key = Registry.LocalMachine.CreateSubKey(KeyName))
        {
            key.SetValue("InstallDir", "/opt/floormap");
            if (withSubKey) key.CreateSubKey("Settings").Close();
        }
    }

    [Fact]
    public void DeletesTheFloormapKeyAndLeavesItsParent()
    {
        CreateKey(false);
        Assert.True(Directory.Exists(Path.Combine(RegistryPath, "LocalMachine", "software", "milabex", "floormap")));

        var result = RunProgram();

        Assert.Equal(0, result.ExitCode);
        Assert.False(KeyExists(KeyName));
        Assert.True(KeyExists(@"SOFTWARE\Milabex"));
    }

    [Fact]
    public void FailsWhenTheKeyIsMissing()
    {
        Registry.LocalMachine.DeleteSubKeyTree(KeyName, false);

        var result = RunProgram();

        Assert.NotEqual(0, result.ExitCode);
        Assert.Contains("ArgumentException", result.Error);
    }

    [Fact]
    public void FailsAndKeepsTheKeyWhenItHasSubkeys()
    {
        CreateKey(true);

        var result = RunProgram();

        Assert.NotEqual(0, result.ExitCode);
        Assert.Contains("InvalidOperationException", result.Error);
        Assert.True(KeyExists(KeyName + @"\Settings"));
        using (var key = Registry.LocalMachine.OpenSubKey(KeyName))
            Assert.Equal("/opt/floormap", key.GetValue("InstallDir"));
    }
}
