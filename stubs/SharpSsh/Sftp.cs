// Stand-in for Tamir.SharpSsh's Sftp class (the SFTP client of the SharpSSH library), with the members SolneRel
// calls. Each call hands on to SSH.NET's SftpClient. The host may carry the port as "host:port" (default 22).
using System;
using System.Collections;
using System.IO;
using Renci.SshNet;

namespace Tamir.SharpSsh
{
    public delegate void FileTransferEvent(string src, string dst, int transferredBytes, int totalBytes, string message);

    public class Sftp
    {
        readonly SftpClient client;

        public Sftp(string sftpHost, string user, string password)
        {
            var i = sftpHost.LastIndexOf(':');
            if (i > 0 && int.TryParse(sftpHost.Substring(i + 1), out var port)) sftpHost = sftpHost.Substring(0, i);
            else port = 22;
            client = new SftpClient(sftpHost, port, user, password);
        }

        public event FileTransferEvent OnTransferProgress;

        public bool Connected => client.IsConnected;
        public void Connect() => client.Connect();
        public void Close() => client.Disconnect();

        /// <summary>Uploads a local file to the remote path, replacing what is there.</summary>
        public void Put(string fromFilePath, string toFilePath)
        {
            using (var src = File.OpenRead(fromFilePath))
            using (var dst = client.Create(toFilePath))
                Copy(src, dst, fromFilePath, toFilePath, "Uploading...");
        }

        /// <summary>Downloads a remote file to the local path.</summary>
        public void Get(string fromFilePath, string toFilePath)
        {
            using (var src = client.OpenRead(fromFilePath))
            using (var dst = File.Create(toFilePath))
                Copy(src, dst, fromFilePath, toFilePath, "Downloading...");
        }

        /// <summary>Copies in blocks on the caller's thread, raising OnTransferProgress after each block as SharpSSH does.</summary>
        void Copy(Stream from, Stream to, string src, string dst, string message)
        {
            int total = (int)from.Length, done = 0, n;
            var buffer = new byte[32768];
            while ((n = from.Read(buffer, 0, buffer.Length)) > 0)
            {
                to.Write(buffer, 0, n);
                done += n;
                OnTransferProgress?.Invoke(src, dst, done, total, message);
            }
        }

        public void Mkdir(string directory) => client.CreateDirectory(directory);
        public bool DirExist(string path) => client.Exists(path) && client.GetAttributes(path).IsDirectory;
        public bool FileExist(string path) => client.Exists(path) && client.GetAttributes(path).IsRegularFile;
        /// <summary>Removes an empty remote directory.</summary>
        public void DirDelete(string path) => client.DeleteDirectory(path);
        public void FileDelete(string path) => client.DeleteFile(path);

        /// <summary>The entries of a remote directory as "name::d" for directories and "name::f" for everything else.</summary>
        public ArrayList GetFileList(string path)
        {
            var list = new ArrayList();
            foreach (var f in client.ListDirectory(path))
                list.Add(f.Name + (f.IsDirectory ? "::d" : "::f"));
            return list;
        }
    }
}
