// Stand-in for the recorder library's resource texts: the English texts of the servers-file
// prompts, looked up by their key. A key it does not hold gives "", which its callers replace by
// their own default.
using System.Collections.Generic;

namespace Zenvito.DigitalSENTRY
{
    public class DSVBResources
    {
        private static readonly Dictionary<string, string> Texts = new Dictionary<string, string>
        {
            { "Locate Server List File.", "Locate Server List File." },
            { "The Servers List file could not be found.", "The Servers List file could not be found." },
            { "Would you like to locate the file?", "Would you like to locate the file?" },
            { "Clicking No will create a new file", "Clicking No will create a new file" },
            { "File Not Found.", "File Not Found." },
            { "Save Servers File.", "Save Servers File." },
            { "File already exists. Do you want to overwrite?", "File already exists. Do you want to overwrite?" },
            { "Overwrite existing file?", "Overwrite existing file?" },
        };

        public string GetString(string key)
        {
            string text;
            return key != null && Texts.TryGetValue(key, out text) ? text : string.Empty;
        }
    }
}
