// Stand-in for the recorder library's registry access, through Microsoft.Win32.Registry (under
// Mono, its own file-backed registry).
using System;
using Microsoft.Win32;

namespace Zenvito.DigitalSENTRY
{
    public class dsRegistry
    {
        internal static RegistryKey Hive(string name)
        {
            switch (name.Trim('\\').ToUpperInvariant())
            {
                case "HKEY_LOCAL_MACHINE": return Registry.LocalMachine;
                case "HKEY_CURRENT_USER": return Registry.CurrentUser;
                case "HKEY_CLASSES_ROOT": return Registry.ClassesRoot;
                case "HKEY_USERS": return Registry.Users;
                default: throw new ArgumentException("Unknown registry hive: " + name, "hive");
            }
        }

        /// <summary>Writes the value under hive\subKey, creating the key; false when it can't be written.</summary>
        public bool SetRegistryValue(string hive, string subKey, string valueName, object value, string valueType)
        {
            try
            {
                using (var key = Hive(hive).CreateSubKey(subKey.Trim('\\')))
                {
                    var kind = string.Equals(valueType, "dword", StringComparison.OrdinalIgnoreCase) ? RegistryValueKind.DWord : RegistryValueKind.String;
                    key.SetValue(valueName, kind == RegistryValueKind.DWord ? (object)Convert.ToInt32(value) : Convert.ToString(value), kind);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }

    public class dsSharedBase
    {
        /// <summary>
        /// Reads a value from a full key path such as "\HKEY_LOCAL_MACHINE\SOFTWARE\Vendor\Product\";
        /// the default when the key or value is missing or can't be read.
        /// </summary>
        public string GetSysParm(string keyPath, string valueName, string defaultValue)
        {
            try
            {
                var path = keyPath.Trim('\\');
                int slash = path.IndexOf('\\');
                using (var key = dsRegistry.Hive(slash < 0 ? path : path.Substring(0, slash)).OpenSubKey(slash < 0 ? string.Empty : path.Substring(slash + 1)))
                {
                    var value = key == null ? null : key.GetValue(valueName);
                    return value == null ? defaultValue : Convert.ToString(value);
                }
            }
            catch (Exception)
            {
                return defaultValue;
            }
        }
    }
}
