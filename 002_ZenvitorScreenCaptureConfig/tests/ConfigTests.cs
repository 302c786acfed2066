/*
 * xUnit creates a new ConfigTests instance for each test, so each test gets its own temporary
 * folder holding an INI path, and the folder is deleted afterwards. The tests drive ConfigManager
 * against real files: defaults when the file is missing, parsing of a prepared file, setters that
 * survive a re-Initialize, no writes when a value is unchanged, and a failed write that is logged
 * while the in-memory value is kept.
 */
using System;
using System.Drawing;
using System.IO;
using log4net;
using log4net.Appender;
using log4net.Config;
using Xunit;
using Zenvitor.ScreenCaptureConfig;

public class ConfigTests : IDisposable
{
    /// <summary>
    /// A random name under the temp folder keeps each test's files apart from the others.
    /// </summary>
    private readonly string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
    private readonly string ini;

    public ConfigTests()
    {
        Directory.CreateDirectory(folder);
        // Only the path is built here, so a test starts without an INI file unless it writes one
        // itself.
        ini = Path.Combine(folder, "Config.ini");
    }

    public void Dispose()
    {
        // The recursive flag also removes the INI file; without it, Delete throws on a folder that
        // isn't empty.
        Directory.Delete(folder, true);
    }

    [Fact]
    public void MissingFileGivesDefaultsAndCreatesNoFile()
    {
        ConfigManager.Initialize(ini);
        Assert.Equal("English", ConfigManager.GetMainConfig().Language);
        Assert.False(ConfigManager.GetMainConfig().CloseToTray);
        Assert.True(ConfigManager.GetMainConfig().ExitConfirm);
        // Colors are compared by ToArgb because Color equality also compares the name, so a named
        // color and an ARGB-built color with the same value are not Equal.
        Assert.Equal(Color.Red.ToArgb(), ConfigManager.GetEditConfig().ForeColor.ToArgb());
        Assert.Equal(Color.White.ToArgb(), ConfigManager.GetEditConfig().BackColor.ToArgb());
        Assert.Equal(12f, ConfigManager.GetEditConfig().FontSize);
        Assert.Equal(100, ConfigManager.GetOutputConfig().JpegQuality);
        Assert.True(ConfigManager.GetHotkeyConfig().Enabled);
        Assert.Equal("", ConfigManager.GetHotkeyConfig().QuickScreenshot1);
        Assert.True(ConfigManager.GetCaptureConfig().IncludeCursor);
        Assert.False(File.Exists(ini));
    }

    [Fact]
    public void PreparedFileIsRead()
    {
        // The lower-case "[main]" and the spaces in "Version = 2.1" check that section names match
        // regardless of case and that values are trimmed.
        File.WriteAllLines(ini, new[] {
            "[main]", "Version = 2.1", "Language=German", "ExitConfirm=true", "LaunchedTimes=7",
            "[Capture]", "IncludeCursor=False", "DirectlyOpenInEditor=True",
            "[Edit]", "ForeColor=4278190335", "FontSize=10.5", "FontFamilyName=Serif",
            "[HotKey]", "QuickScreenshot1=Ctrl+F1" });
        ConfigManager.Initialize(ini);
        Assert.Equal("2.1", ConfigManager.GetMainConfig().Version);
        Assert.Equal("German", ConfigManager.GetMainConfig().Language);
        Assert.False(ConfigManager.GetMainConfig().ExitConfirm);
        Assert.Equal(7, ConfigManager.GetMainConfig().LaunchedTimes);
        Assert.False(ConfigManager.GetCaptureConfig().IncludeCursor);
        Assert.True(ConfigManager.GetCaptureConfig().DirectlyOpenInEditor);
        // The unsigned decimal written for ForeColor is expected to read back as Color.Blue's ARGB
        // value.
        Assert.Equal(Color.Blue.ToArgb(), ConfigManager.GetEditConfig().ForeColor.ToArgb());
        Assert.Equal(10.5f, ConfigManager.GetEditConfig().FontSize);
        Assert.Equal("Serif", ConfigManager.GetEditConfig().FontFamilyName);
        Assert.Equal("Ctrl+F1", ConfigManager.GetHotkeyConfig().QuickScreenshot1);
    }

    [Fact]
    public void SettersWriteWhatIsReadBack()
    {
        File.WriteAllLines(ini, new[] { "; kept", "[Main]", "Version=3" });
        ConfigManager.Initialize(ini);
        ConfigManager.GetMainConfig().CloseToTray = true;
        ConfigManager.GetMainConfig().LaunchedTimes = 5;
        ConfigManager.GetEditConfig().ForeColor = Color.Blue;
        ConfigManager.GetEditConfig().FontSize = 9.5f;
        ConfigManager.GetOutputConfig().LastSaveDir = "/tmp/shots";
        ConfigManager.GetHotkeyConfig().Enabled = false;
        // Re-initializing reads from disk again, so these assertions prove the setters wrote to
        // the file and didn't only cache the values.
        ConfigManager.Initialize(ini);
        Assert.True(ConfigManager.GetMainConfig().CloseToTray);
        Assert.Equal(5, ConfigManager.GetMainConfig().LaunchedTimes);
        Assert.Equal("3", ConfigManager.GetMainConfig().Version);
        Assert.Equal(Color.Blue.ToArgb(), ConfigManager.GetEditConfig().ForeColor.ToArgb());
        Assert.Equal(9.5f, ConfigManager.GetEditConfig().FontSize);
        Assert.Equal("/tmp/shots", ConfigManager.GetOutputConfig().LastSaveDir);
        Assert.False(ConfigManager.GetHotkeyConfig().Enabled);
        Assert.Equal("; kept", File.ReadAllLines(ini)[0]);
    }

    [Fact]
    public void SameValueWritesNothing()
    {
        ConfigManager.Initialize(ini);
        ConfigManager.GetMainConfig().Language = "English";
        // This value equals the default red by ARGB, so the test expects no write and therefore no
        // file.
        ConfigManager.GetEditConfig().ForeColor = Color.FromArgb(255, 255, 0, 0);
        ConfigManager.GetOutputConfig().JpegQuality = 100;
        Assert.False(File.Exists(ini));
    }

    [Fact]
    public void FailedWriteIsLoggedAndValueKept()
    {
        MemoryAppender appender = new MemoryAppender();
        // Attaching a MemoryAppender to the repository of IniConfig's assembly captures the events
        // logged by the failed write.
        BasicConfigurator.Configure(LogManager.GetRepository(typeof(IniConfig).Assembly), appender);
        // The "missing" subfolder is never created, so writing the file fails.
        ConfigManager.Initialize(Path.Combine(folder, "missing", "Config.ini"));
        ConfigManager.GetCaptureConfig().CaptureDelayTime = 3;
        Assert.Equal(3, ConfigManager.GetCaptureConfig().CaptureDelayTime);
        // Assert.Single also requires that exactly one event was logged.
        string message = Assert.Single(appender.GetEvents()).RenderedMessage;
        Assert.Contains("Capture,CaptureDelayTime", message);
    }
}
