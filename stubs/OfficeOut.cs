// Part of the Word, Outlook and SMTP stand-ins (each links this file): the folder they write their
// output to and read their input from, and how each claims its next output file there.
using System;
using System.IO;

internal static partial class OfficeOut
{
    /// <summary>The environment variable WELLERIO_OFFICE_OUT (default: &lt;system temp&gt;/office-out), created if missing.</summary>
    internal static string Folder
    {
        get
        {
            string f = Environment.GetEnvironmentVariable("WELLERIO_OFFICE_OUT");
            if (string.IsNullOrEmpty(f)) f = Path.Combine(Path.GetTempPath(), "office-out");
            Directory.CreateDirectory(f);
            return f;
        }
    }

    /// <summary>Claims the first free &lt;prefix&gt;-&lt;n&gt;&lt;extension&gt; in the folder.</summary>
    internal static string NewFile(string prefix, string extension = ".txt")
    {
        string folder = Folder;
        for (int n = 1; ; n++)
        {
            string path = Path.Combine(folder, prefix + "-" + n + extension);
            if (File.Exists(path)) continue;
            try
            {
                using (new FileStream(path, FileMode.CreateNew)) { }
                return path;
            }
            catch (IOException)
            {
                if (!File.Exists(path)) throw;
            }
        }
    }
}
