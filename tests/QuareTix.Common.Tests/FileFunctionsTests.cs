/*
 * Checks the file helpers: whether a lock held by another handle makes a file count as in use, and
 * how a project title is turned into a file name.
 */
using System;
using System.IO;
using Xunit;

namespace QuareTix.Common.Tests
{
    public class FileFunctionsTests
    {
        [Fact]
        public void FileHeldOpenIsInUseAndMissingFileIsNot()
        {
            // A unique name keeps separate runs from hitting the same file, and it is checked once
            // before the file exists.
            string file = Path.Combine(Path.GetTempPath(), "inuse_" + Guid.NewGuid().ToString("N") + ".ini");
            Assert.False(FileFunctions.FileInUse(file));
            File.WriteAllText(file, "x");
            try
            {
                Assert.False(FileFunctions.FileInUse(file));
                // FileShare.None denies any other open while this stream lives, which is the state
                // FileInUse must detect.
                using (new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None))
                {
                    Assert.True(FileFunctions.FileInUse(file));
                }
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void ProjectTitleBecomesAFileName()
        {
            // Each slash and each colon becomes an underscore, while spaces stay.
            Assert.Equal("Roof 1_2_ East", FileFunctions.AdjustPath("Roof 1/2: East"));
            Assert.Equal(string.Empty, FileFunctions.AdjustPath(null));
            Assert.EndsWith(Path.DirectorySeparatorChar.ToString(), FileFunctions.IncludeSlash("dir"));
        }
    }
}
