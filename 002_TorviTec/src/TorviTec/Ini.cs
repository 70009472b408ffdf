using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Ini
{
    /// <summary>
    /// The program's settings: "key=value" lines in TorviTec.ini beside the program. Each SetValue
    /// writes the file, so the next start reads the value back. A stored value that does not parse
    /// as the type asked for throws FormatException.
    /// </summary>
    static class Settings
    {
        static readonly string FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TorviTec.ini");

        static Dictionary<string, string> Read()
        {
            var values = new Dictionary<string, string>();
            if (File.Exists(FileName))
            {
                foreach (string line in File.ReadAllLines(FileName))
                {
                    int pos = line.IndexOf('=');
                    if (pos > 0)
                        values[line.Substring(0, pos)] = line.Substring(pos + 1);
                }
            }
            return values;
        }

        public static string GetString(string key, string defaultValue)
        {
            string value;
            return Read().TryGetValue(key, out value) ? value : defaultValue;
        }

        public static int GetInt(string key, int defaultValue)
        {
            string value = GetString(key, null);
            return value == null ? defaultValue : int.Parse(value);
        }

        public static bool GetBool(string key, bool defaultValue)
        {
            string value = GetString(key, null);
            return value == null ? defaultValue : bool.Parse(value);
        }

        public static void SetValue(string key, string value)
        {
            Dictionary<string, string> values = Read();
            values[key] = value;
            File.WriteAllLines(FileName, values.Select(pair => pair.Key + "=" + pair.Value));
        }

        public static void SetValue(string key, bool value)
        {
            SetValue(key, value.ToString());
        }

        public static void SetValue(string key, int value)
        {
            SetValue(key, value.ToString());
        }
    }
}
