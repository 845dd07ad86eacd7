// Stand-in for the outside FTP client library (namespace EnterpriseDT.Net.Ftp), which can't be had
// here: only the members the program's FTP module uses. The transfers are handed on to the
// framework's FtpWebRequest, one session each; Connect, which FtpWebRequest has no call for, reads
// the server's greeting over a plain socket. A failed reply is thrown as FTPException with its code.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;

namespace EnterpriseDT.Net.Ftp
{
    // The only modes the program sets.
    public enum FTPConnectMode { PASV }
    public enum FTPTransferType { BINARY }

    public class FTPException : Exception
    {
        public FTPException(string message, int replyCode) : base(message) { ReplyCode = replyCode; }
        public int ReplyCode { get; }
    }

    public class FTPClient
    {
        NetworkCredential credentials;

        public int Timeout { get; set; } = 30000;
        public string RemoteHost { get; set; }
        public FTPConnectMode ConnectMode { get; set; }
        public FTPTransferType TransferType { get; set; }

        public void Connect()
        {
            using (var client = new TcpClient())
            {
                client.ReceiveTimeout = Timeout;
                client.Connect(RemoteHost, 21);
                var stream = client.GetStream();
                string greeting = new StreamReader(stream).ReadLine() ?? "";
                int.TryParse(greeting.Length >= 3 ? greeting.Substring(0, 3) : "", out int code);
                if (code != 220) throw new FTPException(greeting, code);
                var quit = System.Text.Encoding.ASCII.GetBytes("QUIT\r\n");
                stream.Write(quit, 0, quit.Length);
            }
        }

        // Each request logs in with these.
        public void Login(string user, string password) => credentials = new NetworkCredential(user, password);

        // The listing's lines: the server's long form (as `ls -l`) when full, else the names.
        public string[] Dir(string path, bool full)
        {
            string text = new StreamReader(Send(path, full ? WebRequestMethods.Ftp.ListDirectoryDetails : WebRequestMethods.Ftp.ListDirectory, null)).ReadToEnd();
            return text.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None).Where(l => l.Length > 0).ToArray();
        }

        public void Get(string localPath, string remoteFile)
        {
            using (var source = Send(remoteFile, WebRequestMethods.Ftp.DownloadFile, null))
            using (var target = File.Create(localPath))
                source.CopyTo(target);
        }

        public void Put(string localPath, string remoteFile)
        {
            using (var source = File.OpenRead(localPath))
                Send(remoteFile, WebRequestMethods.Ftp.UploadFile, source).Dispose();
        }

        public void MkDir(string directory) => Send(directory, WebRequestMethods.Ftp.MakeDirectory, null).Dispose();
        public void RmDir(string directory) => Send(directory, WebRequestMethods.Ftp.RemoveDirectory, null).Dispose();
        public void Delete(string remoteFile) => Send(remoteFile, WebRequestMethods.Ftp.DeleteFile, null).Dispose();

        // Every request is its own session, so there is none left open to end.
        public void QuitImmediately() { }

        // Runs one request (uploading the given data, if any) and returns the reply's data.
        Stream Send(string path, string method, Stream upload)
        {
            var request = (FtpWebRequest)WebRequest.Create("ftp://" + RemoteHost + "/" + path);
            request.Method = method;
            request.Credentials = credentials;
            request.UsePassive = ConnectMode == FTPConnectMode.PASV;
            request.UseBinary = TransferType == FTPTransferType.BINARY;
            request.KeepAlive = false;
            request.Timeout = Timeout;
            try
            {
                if (upload != null)
                    using (var s = request.GetRequestStream()) upload.CopyTo(s);
                var response = (FtpWebResponse)request.GetResponse();
                var data = new MemoryStream();
                using (response)
                using (var s = response.GetResponseStream()) s.CopyTo(data);
                data.Position = 0;
                return data;
            }
            catch (WebException e) when (e.Response is FtpWebResponse r)
            {
                throw new FTPException(r.StatusDescription?.Trim() ?? e.Message, (int)r.StatusCode);
            }
        }
    }
}
