// Stand-in for the Windows Script Host shell object (IWshRuntimeLibrary, a COM library of Windows):
// WshShell.CreateShortcut and the IWshShortcut members that 006 ralvaRix calls. A shortcut is kept
// as a small text file of "Name=Value" lines at the shortcut's path; Save writes it and
// CreateShortcut reads it back when it exists.
using System;
using System.Collections.Generic;
using System.IO;

namespace IWshRuntimeLibrary
{
    public interface IWshShortcut
    {
        string TargetPath { get; set; }
        string WorkingDirectory { get; set; }
        string IconLocation { get; set; }
        void Save();
    }

    public class WshShell
    {
        // Returns an IWshShortcut as Object, as the COM method does; an existing file fills its values.
        public object CreateShortcut(string PathLink)
        {
            if (string.IsNullOrEmpty(PathLink)) throw new ArgumentException("A shortcut path is required.", "PathLink");
            var link = new WshShortcut(PathLink);
            if (File.Exists(PathLink)) link.Load();
            return link;
        }
    }

    internal class WshShortcut : IWshShortcut
    {
        private const string Header = "[Shortcut]";
        private readonly string _path;

        internal WshShortcut(string path)
        {
            _path = path;
            TargetPath = "";
            WorkingDirectory = "";
            IconLocation = "";
        }

        public string TargetPath { get; set; }
        public string WorkingDirectory { get; set; }
        public string IconLocation { get; set; }

        internal void Load()
        {
            var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string line in File.ReadAllLines(_path))
            {
                int eq = line.IndexOf('=');
                if (eq > 0) values[line.Substring(0, eq)] = line.Substring(eq + 1);
            }
            string v;
            if (values.TryGetValue("TargetPath", out v)) TargetPath = v;
            if (values.TryGetValue("WorkingDirectory", out v)) WorkingDirectory = v;
            if (values.TryGetValue("IconLocation", out v)) IconLocation = v;
        }

        public void Save()
        {
            string dir = Path.GetDirectoryName(Path.GetFullPath(_path));
            if (!Directory.Exists(dir)) throw new DirectoryNotFoundException("Could not find the folder of the shortcut: " + dir);
            File.WriteAllLines(_path, new[] {
                Header,
                "TargetPath=" + (TargetPath ?? ""),
                "WorkingDirectory=" + (WorkingDirectory ?? ""),
                "IconLocation=" + (IconLocation ?? "")
            });
        }
    }
}
