// Stand-in for the ScanSnap manager program (the scanner vendor's host of the device), for running
// the project's ScanSnap scanning under Mono without a scanner.
//
// Its "window" of class "ScanSnap Manager MainWndClass" is the Unix socket
// <WIN32SHIM_WINDOWS or /tmp/win32shim-<uid>>/ScanSnap Manager MainWndClass, which the native shim
// of stubs/Win32Ini reaches with FindWindow/SendMessage. It answers the WM_COPYDATA commands:
//   dwData 2, {int Mode, byte[255] AppName}: Mode 0 reserves the scanner for AppName, Mode 1 releases it;
//   dwData 3, {int Mode, BOOL ScanningSide}: scans for the application holding the scanner.
// A scan reads the SaveFolder of the application's profile ini (the Config value of its key under
// HKLM\SOFTWARE\[Wow6432Node\]PFU\ScanSnap Extension), copies the image files of the folder named by
// the environment variable SCANSNAP_IMAGES (the paper in the feeder) into it, and writes there a
// result ini whose [FILES] section holds Count and File1..FileN. With no image files it answers
// like an empty feeder: the scan is cancelled.
// Answers: 0 done, 1 scanner held by another application, 2 released by another application,
// 3 unknown command, 4 released without being held, 5 scan cancelled.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32;

namespace ScanSnapManager
{
    static class Program
    {
        const string WindowClass = "ScanSnap Manager MainWndClass";
        const int WM_COPYDATA = 0x4A;
        static readonly string[] ImageExtensions = { ".jpg", ".jpeg", ".png", ".bmp", ".tif", ".tiff", ".gif", ".pdf" };
        static string reservedBy;

        [DllImport("kernel32")]
        static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder value, int size, string file);
        [DllImport("kernel32")]
        static extern int WritePrivateProfileString(string section, string key, string value, string file);
        [DllImport("libc")]
        static extern uint getuid();

        static int Main()
        {
            string dir = Environment.GetEnvironmentVariable("WIN32SHIM_WINDOWS");
            if (string.IsNullOrEmpty(dir)) dir = "/tmp/win32shim-" + getuid();
            Directory.CreateDirectory(dir);
            string path = Path.Combine(dir, WindowClass);
            var window = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.IP);
            if (File.Exists(path))
            {
                try { window.Connect(new UnixEndPoint(path)); Console.Error.WriteLine("ScanSnap Manager is already running"); return 1; }
                catch (SocketException) { File.Delete(path); window = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.IP); }
            }
            // Bound under another name and renamed once listening, so the window appears ready.
            File.Delete(path + ".new");
            window.Bind(new UnixEndPoint(path + ".new"));
            window.Listen(5);
            File.Move(path + ".new", path);
            Console.CancelKeyPress += (s, e) => File.Delete(path);
            Console.WriteLine("ScanSnap Manager stand-in: window {0}, feeder {1}", path, Environment.GetEnvironmentVariable("SCANSNAP_IMAGES"));
            while (true)
            {
                using (Socket client = window.Accept())
                {
                    byte[] header = Receive(client, 16);
                    if (header == null) continue;
                    int msg = BitConverter.ToInt32(header, 0), dwData = BitConverter.ToInt32(header, 8), cbData = BitConverter.ToInt32(header, 12);
                    byte[] data = Receive(client, cbData);
                    if (data == null) continue;
                    int answer;
                    try { answer = msg == WM_COPYDATA ? Handle(dwData, data) : 0; }
                    catch (Exception e) { Console.Error.WriteLine(e.Message); answer = 5; }
                    client.Send(BitConverter.GetBytes(answer));
                }
            }
        }

        static int Handle(int command, byte[] data)
        {
            if (command == 2 && data.Length >= 4)
            {
                int mode = BitConverter.ToInt32(data, 0);
                string app = Encoding.ASCII.GetString(data, 4, data.Length - 4).Split('\0')[0];
                Console.WriteLine("{0} {1}", mode == 0 ? "reserve" : "release", app);
                if (mode == 0)
                {
                    if (reservedBy != null && reservedBy != app) return 1;
                    reservedBy = app;
                    return 0;
                }
                if (mode == 1)
                {
                    if (reservedBy == null) return 4;
                    if (reservedBy != app) return 2;
                    reservedBy = null;
                    return 0;
                }
            }
            if (command == 3) return reservedBy == null ? 5 : Scan(reservedBy);
            return 3;
        }

        static int Scan(string app)
        {
            string extensionKey = (Environment.Is64BitOperatingSystem ? @"HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\" : @"HKEY_LOCAL_MACHINE\SOFTWARE\PFU\ScanSnap Extension\") + app;
            string profile = Registry.GetValue(extensionKey, "Config", null) as string;
            var saveFolder = new StringBuilder(1024);
            if (profile != null) GetPrivateProfileString("Scanning", "SaveFolder", "", saveFolder, saveFolder.Capacity, profile);
            string feeder = Environment.GetEnvironmentVariable("SCANSNAP_IMAGES");
            string[] images = string.IsNullOrEmpty(feeder) || !Directory.Exists(feeder) ? new string[0]
                : Directory.GetFiles(feeder).Where(f => ImageExtensions.Contains(Path.GetExtension(f).ToLowerInvariant())).OrderBy(f => f).ToArray();
            Console.WriteLine("scan for {0}: profile {1}, save folder {2}, {3} image(s)", app, profile, saveFolder, images.Length);
            if (saveFolder.Length == 0 || images.Length == 0) return 5;

            Directory.CreateDirectory(saveFolder.ToString());
            string result = Path.Combine(saveFolder.ToString(), "ScanSnapResult" + DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".ini");
            WritePrivateProfileString("FILES", "Count", images.Length.ToString(), result);
            for (int i = 0; i < images.Length; i++)
            {
                string scanned = Path.Combine(saveFolder.ToString(), Path.GetFileName(images[i]));
                File.Copy(images[i], scanned, true);
                WritePrivateProfileString("FILES", "File" + (i + 1), scanned, result);
            }
            return 0;
        }

        static byte[] Receive(Socket client, int count)
        {
            var buffer = new byte[count];
            for (int got = 0, n; got < count; got += n)
                if ((n = client.Receive(buffer, got, count - got, SocketFlags.None)) <= 0) return null;
            return buffer;
        }
    }

    /// <summary>A Unix socket address (sockaddr_un) for Socket.Bind/Connect.</summary>
    class UnixEndPoint : EndPoint
    {
        readonly string path;
        public UnixEndPoint(string path) { this.path = path; }
        public override AddressFamily AddressFamily => AddressFamily.Unix;
        public override SocketAddress Serialize()
        {
            byte[] name = Encoding.UTF8.GetBytes(path);
            var address = new SocketAddress(AddressFamily.Unix, 2 + name.Length + 1);
            for (int i = 0; i < name.Length; i++) address[2 + i] = name[i];
            return address;
        }
        public override EndPoint Create(SocketAddress address) => new UnixEndPoint(path);
    }
}
