// Stand-in for the Windows shell item (a PIDL-backed file or folder) the file dialog lists.
// Here an item is a path on the file system; its "PIDL" is that path.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

namespace Shell
{
    public class ShellItem
    {
        public ShellItem(string path)
        {
            Path = path;
        }

        /// <summary>Full path of the file or folder.</summary>
        public string Path { get; private set; }

        /// <summary>Identifies the item for ShellTreeView.OpenSubfolder; the path itself.</summary>
        public string PIDL { get { return Path; } }

        public string DisplayName
        {
            get
            {
                string name = System.IO.Path.GetFileName(Path.TrimEnd(System.IO.Path.DirectorySeparatorChar));
                return name == "" ? Path : name;
            }
        }

        public string GetPath()
        {
            return Path;
        }

        /// <summary>Subfolders, sorted by name; stops when the token is cancelled.</summary>
        public IEnumerable<ShellItem> GetSubFolders(CancellationToken token)
        {
            return Directory.GetDirectories(Path).OrderBy(p => p, System.StringComparer.OrdinalIgnoreCase)
                .TakeWhile(p => !token.IsCancellationRequested).Select(p => new ShellItem(p));
        }

        /// <summary>Files, sorted by name; stops when the token is cancelled.</summary>
        public IEnumerable<ShellItem> GetItems(CancellationToken token)
        {
            return Directory.GetFiles(Path).OrderBy(p => p, System.StringComparer.OrdinalIgnoreCase)
                .TakeWhile(p => !token.IsCancellationRequested).Select(p => new ShellItem(p));
        }
    }
}
