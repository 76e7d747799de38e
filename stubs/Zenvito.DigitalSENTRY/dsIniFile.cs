// Stand-in for the recorder library's INI file access: a real reader and writer of Windows INI
// files ([section] headers, key=value lines, ';' comments; names compare without case).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Zenvito.DigitalSENTRY
{
    public class dsIniFile
    {
        /// <summary>The section names found by the last GetSectionNames, separated by null characters.</summary>
        public string AllSections { get; private set; } = string.Empty;

        /// <summary>Reads the file's section names into AllSections; false when the file is missing or has none.</summary>
        public bool GetSectionNames(string fileName)
        {
            AllSections = string.Empty;
            if (!File.Exists(fileName))
                return false;
            var names = new List<string>();
            foreach (var line in File.ReadAllLines(fileName))
            {
                string name;
                if (IsSection(line, out name) && !names.Contains(name, StringComparer.OrdinalIgnoreCase))
                    names.Add(name);
            }
            AllSections = string.Join("\0", names);
            return names.Count > 0;
        }

        /// <summary>The value of the key in the section, or "" when the file, section or key is missing.</summary>
        public string GetStringValue(string fileName, string section, string key)
        {
            if (!File.Exists(fileName))
                return string.Empty;
            string current = null;
            foreach (var line in File.ReadAllLines(fileName))
            {
                string name;
                if (IsSection(line, out name))
                {
                    current = name;
                    continue;
                }
                string lineKey, value;
                if (current != null && string.Equals(current, section, StringComparison.OrdinalIgnoreCase)
                    && IsEntry(line, out lineKey, out value) && string.Equals(lineKey, key, StringComparison.OrdinalIgnoreCase))
                    return value;
            }
            return string.Empty;
        }

        /// <summary>
        /// Sets the key in the section, adding the section, the key or the file as needed. As its
        /// callers read it, True means the write failed.
        /// </summary>
        public bool WriteStringValue(string fileName, string section, string key, string value)
        {
            try
            {
                var lines = File.Exists(fileName) ? File.ReadAllLines(fileName).ToList() : new List<string>();
                int sectionStart = -1, insertAt = -1;
                for (int i = 0; i < lines.Count; i++)
                {
                    string name, lineKey, lineValue;
                    if (IsSection(lines[i], out name))
                    {
                        if (sectionStart >= 0)
                            break;
                        if (string.Equals(name, section, StringComparison.OrdinalIgnoreCase))
                            insertAt = sectionStart = i + 1;
                    }
                    else if (sectionStart >= 0 && IsEntry(lines[i], out lineKey, out lineValue))
                    {
                        if (string.Equals(lineKey, key, StringComparison.OrdinalIgnoreCase))
                        {
                            lines[i] = key + "=" + value;
                            File.WriteAllLines(fileName, lines);
                            return false;
                        }
                        insertAt = i + 1;
                    }
                }
                if (sectionStart < 0)
                {
                    lines.Add("[" + section + "]");
                    lines.Add(key + "=" + value);
                }
                else
                {
                    lines.Insert(insertAt, key + "=" + value);
                }
                File.WriteAllLines(fileName, lines);
                return false;
            }
            catch (Exception)
            {
                return true;
            }
        }

        private static bool IsSection(string line, out string name)
        {
            var text = line.Trim();
            name = null;
            if (text.Length < 2 || text[0] != '[' || text[text.Length - 1] != ']')
                return false;
            name = text.Substring(1, text.Length - 2).Trim();
            return true;
        }

        private static bool IsEntry(string line, out string key, out string value)
        {
            var text = line.Trim();
            key = value = null;
            int equals = text.IndexOf('=');
            if (text.StartsWith(";") || equals <= 0)
                return false;
            key = text.Substring(0, equals).Trim();
            value = text.Substring(equals + 1).Trim();
            return true;
        }
    }
}
