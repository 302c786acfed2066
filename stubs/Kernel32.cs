// Stand-in for Windows' kernel32 private-profile functions, which don't exist off Windows: the
// project file compiles it instead of src/Kernel32.cs there. It reads and writes the INI file
// itself: section and key names match whatever their case, and what is missing gives the default.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
namespace Zenvitor.WinAPI
{
    public static class Kernel32
    {
        public static uint GetPrivateProfileInt(string section, string key, int defaultValue, string file)
        {
            string value = Find(section, key, file);
            if (string.IsNullOrEmpty(value))
            {
                return unchecked((uint)defaultValue);
            }
            // The value's leading integer, 0 when it has none; larger numbers keep their low 32 bits.
            int end = value.StartsWith("-") ? 1 : 0;
            while (end < value.Length && char.IsDigit(value[end]))
            {
                end++;
            }
            long number;
            return long.TryParse(value.Substring(0, end), out number) ? unchecked((uint)number) : 0;
        }

        public static uint GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder returnedString, int size, string file)
        {
            string value = Find(section, key, file) ?? defaultValue ?? "";
            if (value.Length > size - 1)
            {
                value = value.Substring(0, Math.Max(size - 1, 0));
            }
            returnedString.Clear().Append(value);
            return (uint)value.Length;
        }

        /// <summary>
        /// Sets the key's value, adding the file, section or key as needed; a null value removes
        /// the key. Every other line stays as it was. False when the file can't be written.
        /// </summary>
        public static bool WritePrivateProfileString(string section, string key, string value, string file)
        {
            try
            {
                List<string> lines = File.Exists(file) ? new List<string>(File.ReadAllLines(file)) : new List<string>();
                int sectionLine, keyLine;
                Locate(lines, section, key, out sectionLine, out keyLine);
                if (keyLine >= 0 && value == null)
                {
                    lines.RemoveAt(keyLine);
                }
                else if (keyLine >= 0)
                {
                    lines[keyLine] = key + "=" + value;
                }
                else if (value != null)
                {
                    if (sectionLine < 0)
                    {
                        lines.Add("[" + section + "]");
                        sectionLine = lines.Count - 1;
                    }
                    // After the section's last line that isn't blank.
                    int end = sectionLine + 1;
                    while (end < lines.Count && !IsSection(lines[end]))
                    {
                        end++;
                    }
                    while (end > sectionLine + 1 && lines[end - 1].Trim() == "")
                    {
                        end--;
                    }
                    lines.Insert(end, key + "=" + value);
                }
                File.WriteAllLines(file, lines);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static string Find(string section, string key, string file)
        {
            if (!File.Exists(file))
            {
                return null;
            }
            string[] lines = File.ReadAllLines(file);
            int sectionLine, keyLine;
            Locate(lines, section, key, out sectionLine, out keyLine);
            return keyLine < 0 ? null : lines[keyLine].Substring(lines[keyLine].IndexOf('=') + 1).Trim();
        }

        /// <summary>
        /// The line numbers of the first section named so and of its key, -1 where missing.
        /// </summary>
        private static void Locate(IList<string> lines, string section, string key, out int sectionLine, out int keyLine)
        {
            sectionLine = keyLine = -1;
            for (int i = 0; i < lines.Count && keyLine < 0; i++)
            {
                string line = lines[i].Trim();
                int equals = line.IndexOf('=');
                if (IsSection(line))
                {
                    if (sectionLine >= 0)
                    {
                        break;
                    }
                    if (string.Equals(line.Substring(1, line.IndexOf(']') - 1).Trim(), section, StringComparison.OrdinalIgnoreCase))
                    {
                        sectionLine = i;
                    }
                }
                else if (sectionLine >= 0 && equals > 0 && string.Equals(line.Substring(0, equals).Trim(), key, StringComparison.OrdinalIgnoreCase))
                {
                    keyLine = i;
                }
            }
        }

        private static bool IsSection(string line)
        {
            return line.Trim().StartsWith("[") && line.IndexOf(']') > 0;
        }
    }
}
