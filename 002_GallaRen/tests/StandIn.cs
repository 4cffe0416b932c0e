using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace GallaRen.Tests
{
    /// <summary>The Central Services stand-in of stubs/, run on a free port with a copy of its data.</summary>
    public sealed class StandIn : IDisposable
    {
        public readonly int Port;
        public readonly string DataFile;
        private readonly Process m_process;

        public StandIn()
        {
            string folder = Path.GetDirectoryName(typeof(StandIn).Assembly.Location);
            DataFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            // Each instance gets its own copy, so what one server writes never reaches the file
            // beside the tests.
            File.Copy(Path.Combine(folder, "pbx-data.xml"), DataFile);
            Port = FreePort();
            ProcessStartInfo info = new ProcessStartInfo("mono", "\"" + Path.Combine(folder, "CentralServicesStandIn.exe") + "\" --data \"" + DataFile + "\" --http " + Port + " --https 0");
            info.UseShellExecute = false;
            info.RedirectStandardOutput = true;
            m_process = Process.Start(info);
            string line = m_process.StandardOutput.ReadLine();
            if (line == null || !line.Contains("ready"))
                throw new InvalidOperationException("the stand-in did not start: " + line);
        }

        public static int FreePort()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        public string Data
        {
            get { return File.ReadAllText(DataFile); }
        }

        public void Dispose()
        {
            if (!m_process.HasExited)
                m_process.Kill();
            m_process.WaitForExit();
            File.Delete(DataFile);
        }
    }
}
