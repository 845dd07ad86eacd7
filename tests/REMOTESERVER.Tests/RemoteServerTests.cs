using System.IO;
using System.Net.Sockets;
using System.Text;
using PVCOMM;
using Xunit;

public class RemoteServerTests
{
    static string[] Ask(int port, params string[] lines)
    {
        using (var c = new TcpClient("127.0.0.1", port))
        {
            var rd = new StreamReader(c.GetStream());
            var answers = new string[lines.Length];
            for (int i = 0; i < lines.Length; i++)
            {
                byte[] b = Encoding.ASCII.GetBytes(lines[i] + "\r\n");
                c.GetStream().Write(b, 0, b.Length);
                answers[i] = rd.ReadLine();
            }
            return answers;
        }
    }

    [Fact]
    public void AnswersRunAndGetallresultsWhileTheVisionServerRunsOnItsOwnPort()
    {
        var vision = new VisionServer(8);
        var remote = new REMOTESERVER.VisionServer(8);
        remote.ProcessRun += (string name, ref VisionServer.PvResults r) => { r.Index = name == "locate" ? 3 : 0; };
        remote.ProcessGetAllResults += (string name, ref VisionServer.PvResults[] r) =>
        {
            r = new VisionServer.PvResults[3];
            for (int n = 1; n < 3; n++)
                r[n] = new VisionServer.PvResults { Xpos = n * 10, ObjectID = n, Info = new float[] { 7 } };
            r[2].srtData = "AB12";
        };
        vision.pvComm.StartServer();
        remote.pvComm.StartServer();
        try
        {
            string[] r = Ask(1458, "run locate", "getallresults locate", "getresults");
            Assert.Equal("0 3", r[0]);
            Assert.Equal("0 1 1 10 0 0 0 0 0 0 0 (7 )|0 2 2 20 0 0 0 0 0 0 0 (7 )[AB12]", r[1]);
            Assert.Equal("-4011 " + VisionServer.ErrorCodes.MalFormedMsg, r[2]);
            Assert.StartsWith("<DATA>0</DATA><STATUS>0,", Ask(1418, "run locate")[0]);
        }
        finally
        {
            remote.Dispose(true);
            vision.Dispose(true);
        }
    }
}
