/*
 * Copies the built solvetra program into a new temporary folder, creates database files beside it,
 * runs it and checks what it prints and which files remain. Each test writes its own files before
 * calling Run, and Run returns only after the process exits. The working directory is kept outside
 * that folder, so the program's results come from files next to its executable.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace solvetra.Tests
{
    /// <summary>Runs the built solvetra from a folder of its own, as a user starts it there.</summary>
    public class ModMainTests
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own empty folder.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "solvetra-" + Guid.NewGuid().ToString("N"));

        public ModMainTests()
        {
            Directory.CreateDirectory(folder);
            // These five copied files are the folder's starting contents, which the
            // missing-database test counts.
            foreach (var name in new[] { "solvetra", "solvetra.dll", "solvetra.runtimeconfig.json", "solvetra.deps.json", "JetAccess.dll" })
                File.Copy(Path.Combine(AppContext.BaseDirectory, name), Path.Combine(folder, name));
        }

        private string Db(string name) => Path.Combine(folder, name);

        private string Run()
        {
            // The working directory is the temp root, not the program's folder, so the tests check
            // that the database is found next to the executable.
            var start = new ProcessStartInfo(Db("solvetra")) { RedirectStandardOutput = true, RedirectStandardInput = true, WorkingDirectory = Path.GetTempPath() };
            using var process = Process.Start(start)!;
            // Closing input at once means any read from input gets end-of-stream instead of
            // waiting.
            process.StandardInput.Close();
            // Output is read to the end before waiting, so a full output pipe cannot block the
            // exit.
            var output = process.StandardOutput.ReadToEnd();
            process.WaitForExit();
            return output;
        }

        [Fact]
        public void CompactsTheDatabaseBesideItAndKeepsTheOriginalAsBackup()
        {
            File.WriteAllText(Db("ci-archive.mdb"), "current");
            File.WriteAllText(Db("backup_ci-archive.mdb"), "older backup");
            var output = Run();
            Assert.Contains("Compact Database Source: " + Db("ci-archive.mdb"), output);
            Assert.Contains("Backup File DELETED: " + Db("backup_ci-archive.mdb"), output);
            Assert.Contains("File MOVE: " + Db("comp_ci-archive.mdb") + " to " + Db("ci-archive.mdb"), output);
            Assert.Equal("current", File.ReadAllText(Db("ci-archive.mdb")));
            // The old backup is replaced by the database's pre-run contents.
            Assert.Equal("current", File.ReadAllText(Db("backup_ci-archive.mdb")));
            Assert.False(File.Exists(Db("comp_ci-archive.mdb")));
        }

        [Fact]
        public void ALeftoverCompactedCopyBecomesTheCompactedBackup()
        {
            File.WriteAllText(Db("ci-archive.mdb"), "current");
            File.WriteAllText(Db("comp_ci-archive.mdb"), "leftover");
            File.WriteAllText(Db("compbak_ci-archive.mdb"), "old leftover");
            var output = Run();
            Assert.Contains("Compressed Backup File DELETED: " + Db("compbak_ci-archive.mdb"), output);
            // The leftover comp_ file takes the place of the deleted compbak_ file.
            Assert.Equal("leftover", File.ReadAllText(Db("compbak_ci-archive.mdb")));
            Assert.Equal("current", File.ReadAllText(Db("ci-archive.mdb")));
        }

        [Fact]
        public void AMissingDatabasePrintsTheErrorBlockAndTouchesNothing()
        {
            var output = Run();
            Assert.Contains("---ERROR---ERROR---", output);
            Assert.Contains("ERROR: System.Runtime.InteropServices.COMException", output);
            // Only the five copied files remain, so no file was created.
            Assert.Equal(5, Directory.GetFiles(folder).Length);
        }
    }
}
