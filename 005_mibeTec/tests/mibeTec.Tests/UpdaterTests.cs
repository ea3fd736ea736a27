using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace mibeTec.Tests
{
    public class UpdaterTests : IDisposable
    {
        static readonly Type program = Assembly.Load("mibeTec").GetType("mibeTec.Program");
        readonly string root = Path.Combine(Path.GetTempPath(), "mibeTecTests", Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            if (Directory.Exists(root)) Directory.Delete(root, true);
        }

        static void Call(string name, params object[] args) =>
            program.GetMethod(name, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic).Invoke(null, args);

        string File(string relative, string text)
        {
            var path = Path.Combine(root, relative);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            System.IO.File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void FewerThanThreeArgumentsChangeNothing()
        {
            var target = File("to/app.exe.config", "old");
            File("from/app.exe.config", "new");

            Call("Main", (object)new[] { Path.Combine(root, "from"), Path.Combine(root, "to") });

            Assert.Equal("old", System.IO.File.ReadAllText(target));
            Assert.True(Directory.Exists(Path.Combine(root, "from")));
        }

        [Fact]
        public void MainReplacesTheTargetWithTheNewFilesWhenNoServiceIsRegistered()
        {
            File("from/app.exe", "new");
            File("from/bin/new.dll", "new");
            File("to/app.exe", "old");
            File("to/dropped.dll", "old");

            Call("Main", (object)new[] { Path.Combine(root, "from"), Path.Combine(root, "to"), "mibeTecTests" + Guid.NewGuid().ToString("N") });

            Assert.Equal("new", System.IO.File.ReadAllText(Path.Combine(root, "to/app.exe")));
            Assert.Equal("new", System.IO.File.ReadAllText(Path.Combine(root, "to/bin/new.dll")));
            Assert.False(System.IO.File.Exists(Path.Combine(root, "to/dropped.dll")));
            Assert.False(Directory.Exists(Path.Combine(root, "from")));
        }

        [Fact]
        public void MainKeepsTheTargetWhenAFileIsLockedDuringTheBackup()
        {
            File("from/app.exe", "new");
            File("to/app.exe", "old");
            var locked = File("to/data/user.dat", "mine");

            using (new FileStream(locked, FileMode.Open, FileAccess.Read, FileShare.None))
                Call("Main", (object)new[] { Path.Combine(root, "from"), Path.Combine(root, "to"), "mibeTecTests" + Guid.NewGuid().ToString("N") });

            Assert.Equal("old", System.IO.File.ReadAllText(Path.Combine(root, "to/app.exe")));
            Assert.Equal("mine", System.IO.File.ReadAllText(locked));
        }

        [Fact]
        public void CopyMergesTheTreeAndRecursiveDeleteRemovesIt()
        {
            File("from/bin/new.dll", "new");
            File("from/app.config", "new");
            File("to/app.config", "old");
            File("to/keep.txt", "kept");

            Call("Copy", Path.Combine(root, "from"), Path.Combine(root, "to"));
            Call("RecursiveDelete", new DirectoryInfo(Path.Combine(root, "from")));

            Assert.Equal("new", System.IO.File.ReadAllText(Path.Combine(root, "to/bin/new.dll")));
            Assert.Equal("new", System.IO.File.ReadAllText(Path.Combine(root, "to/app.config")));
            Assert.Equal("kept", System.IO.File.ReadAllText(Path.Combine(root, "to/keep.txt")));
            Assert.False(Directory.Exists(Path.Combine(root, "from")));
        }
    }
}
