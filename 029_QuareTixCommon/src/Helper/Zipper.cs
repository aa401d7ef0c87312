using System.Collections.Generic;
using System.IO;
using System.IO.Compression;

namespace QuareTix.Common
{
    /// <summary>Packs project files into a zip archive and unpacks them again.</summary>
    public class Zipper
    {
        /// <summary>
        /// Writes a new archive (an existing one is replaced): every file at the archive's root
        /// under its own name, every directory with all its contents under a folder of the
        /// directory's name.
        /// </summary>
        public void ZipFiles(List<string> files, List<string> directories, string zipFileName)
        {
            if (File.Exists(zipFileName))
            {
                File.Delete(zipFileName);
            }
            using (ZipArchive archive = ZipFile.Open(zipFileName, ZipArchiveMode.Create))
            {
                foreach (string file in files)
                {
                    archive.CreateEntryFromFile(file, Path.GetFileName(file));
                }
                foreach (string directory in directories)
                {
                    string root = TrimSeparators(directory);
                    string folder = Path.GetFileName(root);
                    foreach (string file in Directory.GetFiles(root, "*", SearchOption.AllDirectories))
                    {
                        string relative = file.Substring(root.Length + 1).Replace(Path.DirectorySeparatorChar, '/');
                        archive.CreateEntryFromFile(file, folder + "/" + relative);
                    }
                }
            }
        }

        /// <summary>
        /// Unpacks the archive into the target directory, replacing files of the same name. A
        /// source that is a directory (an archive already unpacked, e.g. "Defaults\" for
        /// "Defaults.zip") is copied into the target instead.
        /// </summary>
        public void UnzipFiles(string source, string targetDirectory)
        {
            Directory.CreateDirectory(targetDirectory);
            string sourceDirectory = TrimSeparators(source);
            if (Directory.Exists(sourceDirectory))
            {
                CopyDirectory(sourceDirectory, targetDirectory);
                return;
            }
            using (ZipArchive archive = ZipFile.OpenRead(source))
            {
                string targetRoot = Path.GetFullPath(targetDirectory);
                foreach (ZipArchiveEntry entry in archive.Entries)
                {
                    string name = entry.FullName.Replace('\\', '/');
                    string path = Path.GetFullPath(Path.Combine(targetRoot, name.Replace('/', Path.DirectorySeparatorChar)));
                    if (name.EndsWith("/"))
                    {
                        Directory.CreateDirectory(path);
                        continue;
                    }
                    Directory.CreateDirectory(Path.GetDirectoryName(path));
                    entry.ExtractToFile(path, true);
                }
            }
        }

        private static void CopyDirectory(string source, string target)
        {
            foreach (string file in Directory.GetFiles(source, "*", SearchOption.AllDirectories))
            {
                string destination = Path.Combine(target, file.Substring(source.Length + 1));
                Directory.CreateDirectory(Path.GetDirectoryName(destination));
                File.Copy(file, destination, true);
            }
        }

        private static string TrimSeparators(string path)
        {
            return path.TrimEnd('\\', '/');
        }
    }
}
