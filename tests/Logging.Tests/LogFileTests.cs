using System.IO;
using Logging;
using Xunit;

public class LogFileTests
{
    [Fact]
    public void WritesItsLinesAndKeepsOneBak()
    {
        string dir = Path.Combine(Path.GetTempPath(), "logtest" + System.Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        string fileBase = Path.Combine(dir, "PVLog0");
        try
        {
            LogFile.Create(fileBase);
            LogFile.WriteLine("first run");
            LogFile.Create(fileBase);
            LogFile.Write("second run");
            LogFile.Create(fileBase);

            Assert.Equal(fileBase + ".log", LogFile.FileName());
            string[] bak = File.ReadAllLines(fileBase + ".log.bak");
            Assert.Equal(2, bak.Length);
            Assert.StartsWith("Log started on ", bak[0].Substring(9));
            Assert.EndsWith(" second run", bak[1]);
            Assert.Single(File.ReadAllLines(fileBase + ".log"));
            Assert.Equal(2, Directory.GetFiles(dir).Length);
        }
        finally
        {
            Directory.Delete(dir, true);
        }
    }
}
