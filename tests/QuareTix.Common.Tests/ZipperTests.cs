/*
 * Packs a project file and a folder tree into one archive with Zipper and unpacks it into another
 * folder, checking that the layout and contents come back. A second test checks that UnzipFiles,
 * given a folder path instead of an archive, copies that folder's files.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace QuareTix.Common.Tests
{
    public class ZipperTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "ziptest_" + Guid.NewGuid().ToString("N"));

        public ZipperTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        [Fact]
        public void ProjectFilesAndFoldersUnzipToTheSameLayout()
        {
            string project = Path.Combine(_dir, "project.xml");
            File.WriteAllText(project, "<p/>");
            // A nested subfolder checks that the whole tree is packed, not only the top-level
            // files.
            string visu = Path.Combine(_dir, "Visu");
            Directory.CreateDirectory(Path.Combine(visu, "Sub"));
            File.WriteAllText(Path.Combine(visu, "V3D_a.xml"), "a");
            File.WriteAllText(Path.Combine(visu, "Sub", "b.txt"), "b");
            string zip = Path.Combine(_dir, "project.zip");
            var zipper = new Zipper();

            zipper.ZipFiles(new List<string> { project }, new List<string> { visu }, zip);
            string target = Path.Combine(_dir, "out");
            // The target already holds a project.xml with other content, and the assert below
            // expects the unpacked file to replace it.
            File.WriteAllText(Path.Combine(Directory.CreateDirectory(target).FullName, "project.xml"), "old");
            zipper.UnzipFiles(zip, target);

            Assert.Equal("<p/>", File.ReadAllText(Path.Combine(target, "project.xml")));
            // The packed folder keeps its own name under the target.
            Assert.Equal("a", File.ReadAllText(Path.Combine(target, "Visu", "V3D_a.xml")));
            Assert.Equal("b", File.ReadAllText(Path.Combine(target, "Visu", "Sub", "b.txt")));
        }

        [Fact]
        public void UnpackedSourceFolderIsCopied()
        {
            string source = Path.Combine(_dir, "Defaults");
            Directory.CreateDirectory(source);
            File.WriteAllText(Path.Combine(source, "roof.rst"), "r");
            string target = Path.Combine(_dir, "t");

            // The source path ends in a backslash and the target does not exist yet, so UnzipFiles
            // must create the target and copy the file into it.
            new Zipper().UnzipFiles(source + "\\", target);

            Assert.Equal("r", File.ReadAllText(Path.Combine(target, "roof.rst")));
        }
    }
}
