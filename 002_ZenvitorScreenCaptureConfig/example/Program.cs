/*
 * Initialize has to run before any Get…Config call, and BasicConfigurator before Initialize, so
 * the order of these steps matters. The launch count is raised only after printing, so the output
 * shows the count as it was before this run.
 */
using System;
using log4net.Config;
using Zenvitor.ScreenCaptureConfig;

// Loads the settings from the INI file given, prints them all and counts this launch.
class Program
{
    static void Main(string[] args)
    {
        if (args.Length != 1)
        {
            Console.WriteLine("usage: mono ZenvitorScreenCaptureConfig.Example.exe <ini file>");
            return;
        }
        // Sends log4net output to the console, so anything logged while loading or saving settings
        // is shown next to the printed values.
        BasicConfigurator.Configure();
        ConfigManager.Initialize(args[0]);
        Print("Main", ConfigManager.GetMainConfig());
        Print("HotKey", ConfigManager.GetHotkeyConfig());
        Print("Capture", ConfigManager.GetCaptureConfig());
        Print("Edit", ConfigManager.GetEditConfig());
        Print("Output", ConfigManager.GetOutputConfig());
        ConfigManager.GetMainConfig().LaunchedTimes += 1;
    }

    static void Print(string section, object config)
    {
        Console.WriteLine("[" + section + "]");
        // This lists the public properties of the object's runtime type, and the null argument
        // reads each one as a non-indexed property.
        foreach (var property in config.GetType().GetProperties())
        {
            Console.WriteLine("  {0} = {1}", property.Name, property.GetValue(config, null));
        }
    }
}
