// Stand-in for the Windows API Code Pack's shell objects, which no registry here serves. The
// Windows shell is the host; this stand-in works over the file system: a path is a ShellObject, a
// folder a ShellContainer, a *.library-ms file a library (its known folders are this machine's),
// and Computer lists the drives.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.WindowsAPICodePack.Shell.PropertySystem;

namespace Microsoft.WindowsAPICodePack.Shell
{
    public class ShellObject
    {
        internal ShellObject(string parsingName)
        {
            ParsingName = parsingName;
            Properties = new ShellProperties(this);
        }

        public string ParsingName { get; private set; }

        public ShellProperties Properties { get; private set; }

        internal virtual string DisplayName
        {
            get
            {
                var name = Path.GetFileName(ParsingName.TrimEnd(Path.DirectorySeparatorChar));
                return name == "" ? ParsingName : name;
            }
        }

        /// <summary>
        /// The containing folder; a drive's root lies in Computer.
        /// </summary>
        public virtual ShellObject Parent
        {
            get
            {
                var parent = Path.GetDirectoryName(ParsingName);
                return parent == null ? KnownFolders.Computer : FromParsingName(parent);
            }
        }

        public static ShellObject FromParsingName(string parsingName)
        {
            if (parsingName == KnownFolders.Computer.ParsingName)
                return KnownFolders.Computer;
            if (parsingName.EndsWith(".library-ms", StringComparison.OrdinalIgnoreCase) && File.Exists(parsingName))
                return new ShellNonFileSystemFolder(Path.GetFullPath(parsingName));
            if (Directory.Exists(parsingName))
                return new ShellContainer(Path.GetFullPath(parsingName));
            if (File.Exists(parsingName))
                return new ShellObject(Path.GetFullPath(parsingName));
            throw new ArgumentException(String.Format("'{0}' is neither a file nor a folder.", parsingName), "parsingName");
        }
    }

    public class ShellContainer : ShellObject, IEnumerable<ShellObject>
    {
        internal ShellContainer(string parsingName) : base(parsingName) { }

        public virtual IEnumerator<ShellObject> GetEnumerator()
        {
            return Directory.GetFileSystemEntries(ParsingName).Select(FromParsingName).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// A library (*.library-ms): it holds the folders that its file names, by path or, as Windows'
    /// own libraries do, as knownfolder:{GUID}.
    /// </summary>
    public class ShellNonFileSystemFolder : ShellContainer
    {
        private static readonly Dictionary<string, Environment.SpecialFolder> knownFolders =
            new Dictionary<string, Environment.SpecialFolder>(StringComparer.OrdinalIgnoreCase)
        {
            { "knownfolder:{FDD39AD0-238F-46AF-ADB4-6C85480369C7}", Environment.SpecialFolder.MyDocuments },
            { "knownfolder:{4BD8D571-6D19-48D3-BE97-422220080E43}", Environment.SpecialFolder.MyMusic },
            { "knownfolder:{33E28130-4E1E-4676-835A-98395C3BC3BB}", Environment.SpecialFolder.MyPictures },
            { "knownfolder:{18989B1D-99B5-455B-841C-AB7C74E4DDFC}", Environment.SpecialFolder.MyVideos },
            { "knownfolder:{ED4824AF-DCE4-45A8-81E2-FC7965083634}", Environment.SpecialFolder.CommonDocuments },
            { "knownfolder:{3214FAB5-9757-4298-BB61-92A9DEAA44FF}", Environment.SpecialFolder.CommonMusic },
            { "knownfolder:{B6EBFB86-6907-413C-9AF7-4FC2ABF07CC5}", Environment.SpecialFolder.CommonPictures },
            { "knownfolder:{2400183A-6185-49FB-A2D8-4A392A602BA3}", Environment.SpecialFolder.CommonVideos }
        };

        internal ShellNonFileSystemFolder(string parsingName) : base(parsingName) { }

        private static string FolderPath(string url)
        {
            Environment.SpecialFolder folder;
            return knownFolders.TryGetValue(url, out folder) ? Environment.GetFolderPath(folder) : url;
        }

        internal override string DisplayName
        {
            get { return Path.GetFileNameWithoutExtension(ParsingName); }
        }

        public override IEnumerator<ShellObject> GetEnumerator()
        {
            return XDocument.Load(ParsingName).Descendants().Where(e => e.Name.LocalName == "url")
                            .Select(url => FromParsingName(FolderPath(url.Value))).GetEnumerator();
        }
    }

    /// <summary>
    /// A folder found by its canonical name.
    /// </summary>
    public class KnownFolder : ShellContainer
    {
        internal KnownFolder(string parsingName) : base(parsingName) { }
    }

    internal class ComputerFolder : KnownFolder
    {
        internal ComputerFolder() : base("::{20D04FE0-3AEA-1069-A2D8-08002B30309D}") { }

        internal override string DisplayName
        {
            get { return "Computer"; }
        }

        public override ShellObject Parent
        {
            // This is null in this stub, whereas in the Windows shell the Computer folder's parent
            // is the Desktop.
            get { return null; }
        }

        public override IEnumerator<ShellObject> GetEnumerator()
        {
            return DriveInfo.GetDrives().Where(d => d.IsReady).Select(d => FromParsingName(d.RootDirectory.FullName)).GetEnumerator();
        }
    }

    public static class KnownFolders
    {
        private static readonly KnownFolder computer = new ComputerFolder();

        public static KnownFolder Computer
        {
            get { return computer; }
        }
    }

    public static class KnownFolderHelper
    {
        private static readonly Dictionary<string, Func<string>> folders = new Dictionary<string, Func<string>>
        {
            { "Profile", () => Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) },
            { "Favorites", () => Environment.GetFolderPath(Environment.SpecialFolder.Favorites) },
            { "NetworkPlacesFolder", () => Environment.GetFolderPath(Environment.SpecialFolder.NetworkShortcuts) },
            { "PrintersFolder", () => Environment.GetFolderPath(Environment.SpecialFolder.PrinterShortcuts) },
            { "Common Administrative Tools", () => Environment.GetFolderPath(Environment.SpecialFolder.CommonAdminTools) },
            { "Libraries", () => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Windows", "Libraries") }
        };

        /// <summary>
        /// The known folder of that name on this machine; a name without a folder here throws.
        /// </summary>
        public static KnownFolder FromCanonicalName(string canonicalName)
        {
            // Only MyComputerFolder and the six names below are known here, and a folder missing
            // on disk throws. The Code Pack instead resolves any known folder that Windows has
            // registered under its canonical name.
            if (canonicalName == "MyComputerFolder")
                return KnownFolders.Computer;
            Func<string> folder;
            if (!folders.TryGetValue(canonicalName, out folder) || !Directory.Exists(folder()))
                throw new ArgumentException(String.Format("No known folder '{0}' on this machine.", canonicalName), "canonicalName");
            return new KnownFolder(Path.GetFullPath(folder()));
        }
    }

    /// <summary>
    /// The words that a name must hold, in any case.
    /// </summary>
    public class SearchCondition
    {
        internal SearchCondition(string[] words)
        {
            Words = words;
        }

        internal string[] Words { get; private set; }

        internal bool Matches(ShellObject item)
        {
            return Words.All(w => item.DisplayName.IndexOf(w, StringComparison.CurrentCultureIgnoreCase) >= 0);
        }
    }

    public static class SearchConditionFactory
    {
        /// <summary>
        /// The culture is ignored and the query is only split at spaces into words that must all
        /// occur in the display name. The Code Pack instead hands the query to the Windows
        /// structured query parser.
        /// </summary>
        public static SearchCondition ParseStructuredQuery(string query, CultureInfo cultureInfo)
        {
            return new SearchCondition(query.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries));
        }
    }

    /// <summary>
    /// The items of the given folders whose names match the condition.
    /// </summary>
    public class ShellSearchFolder : ShellContainer
    {
        private readonly SearchCondition condition;
        private readonly ShellContainer[] searchScopePaths;

        public ShellSearchFolder(SearchCondition searchCondition, params ShellContainer[] searchScopePath)
            : base("search-ms:query=" + String.Join(" ", searchCondition.Words))
        {
            condition = searchCondition;
            searchScopePaths = searchScopePath;
        }

        public override ShellObject Parent
        {
            get { return searchScopePaths.First(); }
        }

        public override IEnumerator<ShellObject> GetEnumerator()
        {
            // Only the items directly inside each scope folder are matched, and by name alone,
            // whereas a Windows search folder also searches subfolders.
            return searchScopePaths.SelectMany(c => c).Where(condition.Matches).GetEnumerator();
        }
    }

    public class IconReference
    {
        public IconReference(string moduleName, int resourceId)
        {
            ModuleName = moduleName;
            ResourceId = resourceId;
        }

        internal string ModuleName { get; private set; }
        internal int ResourceId { get; private set; }
    }
}
