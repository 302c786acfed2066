/*
 * Persists screen-capture settings as sections of one Windows INI file through the kernel32
 * private-profile functions. IniConfig holds a section name and a file path and supplies typed
 * readers and a string writer. Each settings class derives from it, reads every key into private
 * fields in its constructor, and writes a key back only when a property setter gets a value
 * different from the current one. ConfigManager.Initialize creates one instance per section over
 * the same file, and its static getters return those instances, which stay null until Initialize
 * has run.
 */
using Zenvitor.WinAPI;
using log4net;
using System;
using System.Drawing;
using System.Text;
namespace Zenvitor.ScreenCaptureConfig
{
    /// <summary>
    /// Base for one INI section. Subclasses call the protected readers once while loading, then
    /// call UpdateValueInIniFile from their setters. Every value travels as text in the file, so
    /// each typed reader converts from text and each setter converts to text.
    /// </summary>
    public abstract class IniConfig
    {
        /// <summary>
        /// Used only to report failed writes.
        /// </summary>
        private readonly ILog log = LogManager.GetLogger(typeof(IniConfig));
        private string iniFilePath = "";
        /// <summary>
        /// Passed as the section name to every profile call, so two instances with the same appName
        /// and path share keys.
        /// </summary>
        protected string appName = "";
        protected IniConfig(string appName, string iniFilePath)
        {
            this.appName = appName;
            this.iniFilePath = iniFilePath;
        }
 
        #region Read/Write value from/into ini file
         
        /// <summary>
        /// Reads the key as a string with an empty fallback, so a missing key and a key with an
        /// empty value both give defaultValue.
        /// </summary>
        protected bool ReadBoolValueFromIniFile(string keyName, bool defaultValue)
        {
            if (string.IsNullOrEmpty(appName) || string.IsNullOrEmpty(keyName) || string.IsNullOrEmpty(iniFilePath))
            {
                return defaultValue;
            }

            string value = ReadStringValueFromIniFile(keyName, "");
            // The comparison is exact and case-sensitive and matches what bool.ToString writes.
            // For example, "True" gives true, while "true", "1" or "yes" give false rather than
            // the default.
            return value == "" ? defaultValue : value == "True";
        }

        /// <summary>
        /// Unlike the bool and float readers, this asks Windows to parse the number directly and
        /// returns defaultValue when the key is absent.
        /// </summary>
        protected int ReadIntValueFromIniFile(string keyName, int defaultValue) 
        {
            if (string.IsNullOrEmpty(appName) || string.IsNullOrEmpty(keyName) || string.IsNullOrEmpty(iniFilePath))
            {
                return defaultValue;
            }

            // GetPrivateProfileInt returns an unsigned value, so the cast back to int is what
            // makes a stored negative number come out negative.
            return (int)(Kernel32.GetPrivateProfileInt(appName, keyName, defaultValue, iniFilePath));
        }

        /// <summary>
        /// Used for ARGB colors, whose values do not fit a signed int.
        /// </summary>
        protected uint ReadUintValueFromIniFile(string keyName, uint defaultValue)
        {
            if (string.IsNullOrEmpty(appName) || string.IsNullOrEmpty(keyName) || string.IsNullOrEmpty(iniFilePath))
            {
                return defaultValue;
            }

            // The default is reinterpreted as a signed int for the call. For example, 0xFFFF0000
            // is passed as -65536 and, if the key is missing, returns as the same bit pattern,
            // 0xFFFF0000.
            return Kernel32.GetPrivateProfileInt(appName, keyName, (int)defaultValue, iniFilePath);
        }

        /// <summary>
        /// Falls back to defaultValue both for a missing or empty key and for text that does not
        /// parse as a float.
        /// </summary>
        protected float ReadFloatValueFromIniFile(string keyName, float defaultValue) 
        {
            if (string.IsNullOrEmpty(appName) || string.IsNullOrEmpty(keyName) || string.IsNullOrEmpty(iniFilePath))
            {
                return defaultValue;
            }

            string strValue = ReadStringValueFromIniFile(keyName, "");
            float tmpValue;
            // float.TryParse uses the current culture, as float.ToString does in the FontSize
            // setter, so a value saved under one decimal separator may not parse under another.
            return (strValue != "" && float.TryParse(strValue, out tmpValue)) ? tmpValue : defaultValue;
        }

        protected string ReadStringValueFromIniFile(string keyName, string defaultValue) 
        {
            if (string.IsNullOrEmpty(appName) || string.IsNullOrEmpty(keyName) || string.IsNullOrEmpty(iniFilePath))
            {
                return defaultValue;
            }

            // The buffer is 512 characters and GetPrivateProfileString cuts off values that do not
            // fit, so a longer path or name comes back truncated.
            const int capacity = 512;
            StringBuilder strBuilder = new StringBuilder(capacity);
            Kernel32.GetPrivateProfileString(appName, keyName, defaultValue, strBuilder, capacity, iniFilePath);
            return strBuilder.ToString();
        }

        /// <summary>
        /// Writes valueStr as text under appName and keyName, creating the section or key if
        /// needed. A failed write is only logged and nothing is thrown, so the caller's in-memory
        /// value and the file can differ afterwards.
        /// </summary>
        protected void UpdateValueInIniFile(string keyName, string valueStr)
        {
            if (!Kernel32.WritePrivateProfileString(appName, keyName, valueStr, iniFilePath))
            {
                log.ErrorFormat("Failed to save {0},{1} values {2} to {3}, error message {4}.", appName, keyName, valueStr, iniFilePath, Win32.GetMessage(Win32.GetLastErrorCode()));
            }
        } 

        #endregion
    }

    /// <summary>
    /// Capture-behaviour settings stored in the section named by appName, which ConfigManager
    /// passes as "Capture".
    /// </summary>
    public class CaptureConfig : IniConfig
    {
        private bool includeCursor = true;
        private int maxShowTipsTime = 1;
        private bool directlyOpenInEditor = false;
        private bool hideWhileCapturing = true;
        private int captureDelayTime = 0;

        public bool IncludeCursor
        {
            get
            {
                return includeCursor;
            }
            set
            {
                // The comparison means that assigning the current value causes no file write. The
                // field is set before the write, so if the write fails the property still returns
                // the new value. Every setter in these classes follows this same pattern.
                if (includeCursor != value)
                {
                    includeCursor = value;
                    UpdateValueInIniFile("IncludeCursor", includeCursor.ToString());
                }
            }
        }

        public int MaxShowTipsTime
        {
            get
            {
                return maxShowTipsTime;
            }
            set
            {
                if (maxShowTipsTime != value)
                {
                    maxShowTipsTime = value;
                    UpdateValueInIniFile("MaxShowTipsTime", maxShowTipsTime.ToString());
                }
            }
        }

        public bool DirectlyOpenInEditor
        {
            get
            {
                return directlyOpenInEditor;
            }
            set
            {
                if (directlyOpenInEditor != value)
                {
                    directlyOpenInEditor = value;
                    UpdateValueInIniFile("DirectlyOpenInEditor", directlyOpenInEditor.ToString());
                }
            }
        }

        public bool HideWhileCapturing
        {
            get
            {
                return hideWhileCapturing;
            }
            set
            {
                if (hideWhileCapturing != value)
                {
                    hideWhileCapturing = value;
                    UpdateValueInIniFile("HideWhileCapturing", hideWhileCapturing.ToString());
                }
            }
        }

        public int CaptureDelayTime
        {
            get
            {
                return captureDelayTime;
            }
            set
            {
                if (captureDelayTime != value)
                {
                    captureDelayTime = value;
                    UpdateValueInIniFile("CaptureDelayTime", captureDelayTime.ToString());
                }
            }
        }

        public CaptureConfig(string appName, string iniFilePath) 
            : base(appName, iniFilePath)
        {
            // Loading in the constructor overwrites the field initializers, so the defaults that
            // count are the ones passed to the readers in LoadValuesFromIniFile.
            LoadValuesFromIniFile();
        }

        /// <summary>
        /// Assigns the fields directly instead of going through the properties, so loading never
        /// writes anything back to the file.
        /// </summary>
        private void LoadValuesFromIniFile()
        {
            includeCursor = ReadBoolValueFromIniFile("IncludeCursor", true);
            maxShowTipsTime = ReadIntValueFromIniFile("MaxShowTipsTime", 1);
            directlyOpenInEditor = ReadBoolValueFromIniFile("DirectlyOpenInEditor", false);
            hideWhileCapturing = ReadBoolValueFromIniFile("HideWhileCapturing", true);
            captureDelayTime = ReadIntValueFromIniFile("CaptureDelayTime", 0);
        }
    }
    
    /// <summary>
    /// Static holder for one instance of each section class, all bound to the same INI file. It has
    /// no locking, and the getters simply return whatever Initialize last stored.
    /// </summary>
    public class ConfigManager
    {
        /// <summary>
        /// Each field is null until Initialize runs and is replaced wholesale on every later call.
        /// </summary>
        private static MainConfig mainConfig;
        private static HotKeyConfig hotkeyConfig;
        private static CaptureConfig captureConfig;
        private static EditConfig editConfig;
        private static OutputConfig outputConfig;

        /// <summary>
        /// The private instance constructor keeps callers on the static API only.
        /// </summary>
        private ConfigManager() { }
        static ConfigManager() { }

        /// <summary>
        /// Must run before any getter. Each constructor reads its section from disk immediately.
        /// Calling Initialize again re-reads the file into new objects, while objects handed out
        /// earlier keep their old values.
        /// </summary>
        public static void Initialize(string iniFilePath)
        {
            mainConfig = new MainConfig("Main", iniFilePath);
            hotkeyConfig = new HotKeyConfig("HotKey", iniFilePath);
            captureConfig = new CaptureConfig("Capture", iniFilePath);
            editConfig = new EditConfig("Edit", iniFilePath);
            outputConfig = new OutputConfig("Output", iniFilePath);
        }

        /// <summary>
        /// Returns null if Initialize has not been called yet.
        /// </summary>
        public static MainConfig GetMainConfig()
        {
            return mainConfig;
        }

        public static HotKeyConfig GetHotkeyConfig()
        {
            return hotkeyConfig;
        }

        public static CaptureConfig GetCaptureConfig()
        {
            return captureConfig;
        }

        public static EditConfig GetEditConfig()
        {
            return editConfig;
        }

        public static OutputConfig GetOutputConfig()
        {
            return outputConfig;
        }
    }
    /// <summary>
    /// Drawing settings for the editor: three line widths, two colors and a font. Colors are stored
    /// as unsigned decimal ARGB numbers, the font size as culture-formatted text, and the family as
    /// a plain name.
    /// </summary>
    public class EditConfig : IniConfig
    {
        private int thinLineWidth = 2;
        private int middleLineWidth = 5;
        private int thickLineWidth = 8;
        private Color foreColor = Color.Red;
        private Color backColor = Color.White;
        private float fontSize = 12;
        /// <summary>
        /// This initializer and the load default both use the generic sans-serif family's name, so
        /// a missing key reproduces the same font.
        /// </summary>
        private string fontFamilyName = FontFamily.GenericSansSerif.Name;

        public int ThinLineWidth
        {
            get 
            {
                return  thinLineWidth;
            }
            set 
            {
                if (thinLineWidth != value)
                {
                    thinLineWidth = value;
                    UpdateValueInIniFile("ThinLineWidth", thinLineWidth.ToString());
                }
            }
        }

        public int MiddleLineWidth
        {
            get 
            {
                return  middleLineWidth;
            }
            set 
            {
                if (middleLineWidth != value)
                {
                    middleLineWidth = value;
                    UpdateValueInIniFile("MiddleLineWidth", middleLineWidth.ToString());
                }
            }
        }

        public int ThickLineWidth
        {
            get 
            {
                return  thickLineWidth;
            }
            set 
            {
                if (thickLineWidth != value)
                {
                    thickLineWidth = value;
                    UpdateValueInIniFile("ThickLineWidth", thickLineWidth.ToString());
                }
            }
        }
        
        public Color ForeColor
        {
            get 
            {
                return  foreColor;
            }
            set 
            {
                // Color equality also compares whether a color is a named known color. Setting
                // Color.Red over a value loaded with FromArgb therefore counts as a change and
                // rewrites the same number.
                if (foreColor != value)
                {
                    foreColor = value;
                    // Writes the 32-bit ARGB as an unsigned decimal so that it has no minus sign.
                    // For example, Color.Red gives ToArgb() -65536, which is written as
                    // 4294901760.
                    UpdateValueInIniFile("ForeColor", ((uint)foreColor.ToArgb()).ToString());
                }
            }
        }

        public Color BackColor
        {
            get 
            {
                return  backColor;
            }
            set 
            {
                if (backColor != value)
                {
                    backColor = value;
                    UpdateValueInIniFile("BackColor", ((uint)backColor.ToArgb()).ToString());
                }
            }
        }

        public float FontSize
        {
            get
            {
                return fontSize;
            }
            set
            {
                if (fontSize != value)
                {
                    fontSize = value;
                    // Uses the current culture's format, which ReadFloatValueFromIniFile parses
                    // back in the same culture.
                    UpdateValueInIniFile("FontSize", fontSize.ToString());
                }
            }
        }

        public string FontFamilyName
        {
            get
            {
                return fontFamilyName;
            }
            set
            {
                if (fontFamilyName != value)
                {
                    fontFamilyName = value;
                    UpdateValueInIniFile("FontFamilyName", fontFamilyName);
                }
            }
        }

        public EditConfig(string appName, string iniFilePath) 
            : base(appName, iniFilePath)
        {
            LoadValuesFromIniFile();
        }

        private void LoadValuesFromIniFile()
        {
            thinLineWidth = ReadIntValueFromIniFile("ThinLineWidth", 2);
            middleLineWidth = ReadIntValueFromIniFile("MiddleLineWidth", 5);
            thickLineWidth = ReadIntValueFromIniFile("ThickLineWidth", 8);
            // Reads the unsigned ARGB and reinterprets it as int for FromArgb. The default
            // 0xFFFF0000 becomes -65536, which is opaque red and matches the field initializer,
            // and 0xFFFFFFFF below is opaque white.
            foreColor = Color.FromArgb((int)ReadUintValueFromIniFile("ForeColor", 0xFFFF0000));
            backColor = Color.FromArgb((int)ReadUintValueFromIniFile("BackColor", 0xFFFFFFFF));
            // A FontSize value that cannot be parsed falls back to 12 instead of failing.
            fontSize = ReadFloatValueFromIniFile("FontSize", 12);
            fontFamilyName = ReadStringValueFromIniFile("FontFamilyName", FontFamily.GenericSansSerif.Name);
        }
    }
    /// <summary>
    /// Hotkey settings. Each hotkey is kept as an opaque string that this class stores and returns
    /// without checking its contents.
    /// </summary>
    public class HotKeyConfig : IniConfig
    {
        private bool enabled = true;
        private string quickScreenshot1 = "";
        private string quickScreenshot2 = "";
        private string advancedScreenshot = "";

        public bool Enabled
        {
            get
            {
                return enabled;
            }
            set
            {
                if (enabled != value)
                {
                    enabled = value;
                    UpdateValueInIniFile("Enabled", value.ToString());
                }
            }
        }

        public string QuickScreenshot1
        {
            get
            {
                return quickScreenshot1;
            }
            set
            {
                if (quickScreenshot1 != value)
                {
                    quickScreenshot1 = value;
                    UpdateValueInIniFile("QuickScreenshot1", value);
                }
            }
        }

        public string QuickScreenshot2
        {
            get
            {
                return quickScreenshot2;
            }
            set
            {
                if (quickScreenshot2 != value)
                {
                    quickScreenshot2 = value;
                    UpdateValueInIniFile("QuickScreenshot2", value);
                }
            }
        }

        public string AdvancedScreenshot
        {
            get
            {
                return advancedScreenshot;
            }
            set
            {
                if (advancedScreenshot != value)
                {
                    advancedScreenshot = value;
                    UpdateValueInIniFile("AdvancedScreenshot", value);
                }
            }
        }

        /// <summary>
        /// The internal constructor means that, outside this assembly, instances come only from
        /// ConfigManager.
        /// </summary>
        internal HotKeyConfig(string appName, string iniFilePath)
            : base(appName, iniFilePath)
        {
            LoadValuesFromIniFile();
        }

        private void LoadValuesFromIniFile()
        {
            enabled = ReadBoolValueFromIniFile("Enabled", true);
            // An empty string is both the default and what a missing key gives, so it cannot be
            // told apart from an explicitly blank hotkey.
            quickScreenshot1 = ReadStringValueFromIniFile("QuickScreenshot1", "");
            quickScreenshot2 = ReadStringValueFromIniFile("QuickScreenshot2", "");
            advancedScreenshot = ReadStringValueFromIniFile("AdvancedScreenshot", "");
        }
    }
    /// <summary>
    /// General application settings, plus a Version value that is read from the file but never
    /// written by this class.
    /// </summary>
    public class MainConfig : IniConfig
    {
        private string language = "";
        private bool exitConfirm = true;
        /// <summary>
        /// The initializer says true but LoadValuesFromIniFile uses false as the default, and the
        /// load runs in the constructor. A missing key therefore gives false.
        /// </summary>
        private bool closeToTray = true;
        private int launchedTimes = 0;
        private bool autoRunWhenWindowsStart = false;

        public string Language
        {
            get
            {
                return language;
            }
            set
            {
                if (language != value)
                {
                    language = value;
                    UpdateValueInIniFile("Language", language);
                }
            }
        }

        /// <summary>
        /// The private setter means this value comes only from the file at construction and is
        /// never saved back.
        /// </summary>
        public string Version
        {
            get;
            private set;
        }

        public bool ExitConfirm
        {
            get
            {
                return exitConfirm;
            }
            set
            {
                if (exitConfirm != value)
                {
                    exitConfirm = value;
                    UpdateValueInIniFile("ExitConfirm", exitConfirm.ToString());
                }
            }
        }

        public bool CloseToTray
        {
            get
            {
                return closeToTray;
            }
            set
            {
                if (closeToTray != value)
                {
                    closeToTray = value;
                    UpdateValueInIniFile("CloseToTray", closeToTray.ToString());
                }
            }
        }

        public int LaunchedTimes
        {
            get 
            {
                return  launchedTimes;
            }
            set
            {
                if (launchedTimes != value)
                {
                    launchedTimes = value;
                    // Each change rewrites the file, so incrementing this on every start costs one
                    // write per start.
                    UpdateValueInIniFile("LaunchedTimes", launchedTimes.ToString());
                }
            }
        }

        public bool AutoRunWhenWindowsStart
        {
            get 
            {
                return  autoRunWhenWindowsStart;
            }
            set 
            {
                if (autoRunWhenWindowsStart != value)
                {
                    autoRunWhenWindowsStart = value;
                    UpdateValueInIniFile("AutoRunWhenWindowsStart", autoRunWhenWindowsStart.ToString());
                }
            }
        }

        internal MainConfig(string appName, string iniFilePath) 
            : base(appName, iniFilePath)
        {
            LoadValuesFromIniFile();
        }

        private void LoadValuesFromIniFile()
        {
            // A missing key gives "English" even though the field initializer is empty.
            language = ReadStringValueFromIniFile("Language", "English");
            Version = ReadStringValueFromIniFile("Version", "");
            exitConfirm = ReadBoolValueFromIniFile("ExitConfirm", true);
            closeToTray = ReadBoolValueFromIniFile("CloseToTray", false);
            launchedTimes = ReadIntValueFromIniFile("LaunchedTimes", 0);
            autoRunWhenWindowsStart = ReadBoolValueFromIniFile("AutoRunWhenWindowsStart", false);
        }
    }
    
    /// <summary>
    /// Save and print settings, loaded from and written to the section passed as appName.
    /// </summary>
    public class OutputConfig : IniConfig
    {
        private string lastSaveDir = "";
        private string lastSaveFormat = "";
        /// <summary>
        /// No range is enforced here. Whatever integer the file or a caller supplies is stored and
        /// written back as it is.
        /// </summary>
        private int jpegQuality = 100;
        private bool printAllowEnlarge = false;
        private bool printAllowShrink = true;
        private bool printCenterOnPaper = false;

        public string LastSaveDir
        {
            get
            {
                return lastSaveDir;
            }
            set 
            {
                if (lastSaveDir != value)
                {
                    lastSaveDir = value;
                    // Stored as raw text, so a directory path longer than the 511 characters the
                    // reader returns comes back shortened on the next load.
                    UpdateValueInIniFile("LastSaveDir", lastSaveDir);
                }
            }
        }

        public string LastSaveFormat
        {
            get 
            {
                return  lastSaveFormat;
            }
            set 
            {
                if (lastSaveFormat != value)
                {
                    lastSaveFormat = value;
                    UpdateValueInIniFile("LastSaveFormat", lastSaveFormat);
                }
            }
        }

        public int JpegQuality
        {
            get
            {
                return jpegQuality;
            }
            set 
            {
                if (jpegQuality != value)
                {
                    jpegQuality = value;
                    UpdateValueInIniFile("JpegQuality", jpegQuality.ToString());
                }
            }
        }

        public bool PrintAllowEnlarge
        {
            get 
            {
                return  printAllowEnlarge;
            }
            set 
            {
                if (printAllowEnlarge != value)
                {
                    printAllowEnlarge = value;
                    UpdateValueInIniFile("PrintAllowEnlarge", printAllowEnlarge.ToString());
                }
            }
        }

        public bool PrintAllowShrink
        {
            get
            {
                return printAllowShrink;
            }
            set 
            {
                if (printAllowShrink != value)
                {
                    printAllowShrink = value;
                    UpdateValueInIniFile("PrintAllowShrink", printAllowShrink.ToString());
                }
            }
        }

        public bool PrintCenterOnPaper
        {
            get 
            {
                return  printCenterOnPaper;
            }
            set 
            {
                if (printCenterOnPaper != value)
                {
                    printCenterOnPaper = value;
                    UpdateValueInIniFile("PrintCenterOnPaper", printCenterOnPaper.ToString());
                }
            }
        }

        internal OutputConfig(string appName, string iniFilePath) 
            : base(appName, iniFilePath)
        {
            LoadValuesFromIniFile();
        }

        private void LoadValuesFromIniFile()
        {
            lastSaveDir = ReadStringValueFromIniFile("LastSaveDir", "");
            lastSaveFormat = ReadStringValueFromIniFile("LastSaveFormat", "");
            // An absent key gives 100, the same as the initializer.
            jpegQuality = ReadIntValueFromIniFile("JpegQuality", 100);
            printAllowEnlarge = ReadBoolValueFromIniFile("PrintAllowEnlarge", false);
            printAllowShrink = ReadBoolValueFromIniFile("PrintAllowShrink", true);
            // Like the other booleans, any stored text other than exactly "True" loads as false,
            // while a missing or empty key loads as false by default here.
            printCenterOnPaper = ReadBoolValueFromIniFile("PrintCenterOnPaper", false);
        }
    }
}
