// Stand-in for VSPortLib, the COM interop of the virtual serial port driver and its ActiveX
// control: the interfaces IVSPortAx and _IVSPortAxEvents as AxVSPortLib calls them, and the port
// class VSPortAx. A port that VSPortAx creates is a pseudo-terminal whose other end is linked as
// /dev/<port name>, so any serial program opens it; Write* send to that program and InCount/Read*
// take what it wrote. Baudrate is the one the program set. Members nothing here uses only keep
// their values. Uses libc only (Linux, x86 and Arm).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace VSPortLib
{
    public interface IVSPortAx
    {
        bool IsOpened { get; }
        int InCount { get; }
        int HandleControl { get; }
        bool DeleteOnExit { get; set; }
        int CountVirtualPort { get; }
        bool IsCreated { get; }
        int Parity { get; set; }
        int StopBits { get; set; }
        int Databits { get; set; }
        int Baudrate { get; set; }
        int ControlHandShake { get; set; }
        int FlowReplace { get; set; }
        string PortOpenAppPath { get; }
        int AccessMaskCount { get; }
        bool Rts { get; }
        bool Dtr { get; }
        int PortOpenAppId { get; }
        bool SetLineControl(int stopBits, int parity, int wordLength);
        bool SetHandflow(uint controlHandShake, uint flowReplace, int xOnLimit, int xOffLimit);
        bool SetChars(sbyte eofChar, sbyte errorChar, sbyte breakChar, sbyte eventChar, sbyte xOnChar, sbyte xOffChar);
        bool AppendAccessMask(string mask, bool access);
        bool InsertAccessMask(string mask, bool access, int pos);
        bool GetAccessMask(int pos, out string mask, out bool access);
        bool DeleteAccessMask(int pos);
        bool ClearAccessMask();
        bool CreatePort(string portName);
        bool Delete();
        int Write(ref byte buffer, int count);
        int Read(out byte buffer, ref int count);
        bool SetDSR(bool dsr);
        bool SetCTS(bool cts);
        bool PurgeQueue();
        bool ResetBus();
        bool Attach(string portName);
        bool SetRING(bool ring);
        bool SetDCD(bool dcd);
        bool SetTimeouts(int readIntervalTimeout, int readTotalTimeoutMultiplier, int readTotalTimeoutConstant, int writeTotalTimeoutMultiplier, int writeTotalTimeoutConstant);
        bool SetStrictBaudrate(bool strictBaudrate);
        bool SetBreak(bool @break);
        bool SetWiring(int dtr, int rts, int out1, int out2);
        string EnumVirtualPort(int numberPort);
        int WriteStr(string @string);
        string ReadStr();
        object ReadArray(int count);
        int WriteArray(object buffer);
    }

    public interface _IVSPortAxEvents
    {
        void OnRxChar(int count);
        void OnDTR(bool dtr);
        void OnRTS(bool rts);
        void OnRING(bool ring);
        void OnOpenClose(bool opened);
        void OnTimeouts(int readIntervalTimeout, int readTotalTimeoutMultiplier, int readTotalTimeoutConstant, int writeTotalTimeoutMultiplier, int writeTotalTimeoutConstant);
        void OnLineControl(int stopBits, int parity, int wordLength);
        void OnHandflow(int controlHandShake, int flowReplace, int xOnLimit, int xOffLimit);
        void OnSpecialChars(int eofChar, int errorChar, int breakChar, int eventChar, int xOnChar, int xOffChar);
        void OnBaudRate(int baudrate);
        void OnEvent(int evtMask);
        void OnBreak(bool bBreak);
    }

    /// <summary>
    /// No _IVSPortAxEvents event is ever raised here, unlike the control, which signals received
    /// data, line changes and open or close through them; a caller learns of incoming data only
    /// from InCount or a read.
    /// </summary>
    public class VSPortAx : IVSPortAx
    {
        private const int O_RDWR = 2, O_NOCTTY = 0x100, O_NONBLOCK = 0x800, TCSANOW = 0, FIONREAD = 0x541B;
        // Baud rates by termios speed code: 0-15, then 0x1001 onwards.
        private static readonly int[] Speeds = { 0, 50, 75, 110, 134, 150, 200, 300, 600, 1200, 1800, 2400, 4800, 9600, 19200, 38400 };
        private static readonly int[] HighSpeeds = { 57600, 115200, 230400, 460800, 500000, 576000, 921600, 1000000, 1152000, 1500000, 2000000, 2500000, 3000000, 3500000, 4000000 };
        /// <summary>
        /// The list is static and fed only by CreatePort and Delete, so CountVirtualPort and
        /// EnumVirtualPort see just the ports made by VSPortAx objects in this process, not every
        /// virtual port of the driver.
        /// </summary>
        private static readonly List<string> Ports = new List<string>();

        private int fd = -1;
        private string link;
        private readonly List<KeyValuePair<string, bool>> masks = new List<KeyValuePair<string, bool>>();

        [DllImport("libc", SetLastError = true)] private static extern int posix_openpt(int flags);
        [DllImport("libc")] private static extern int grantpt(int fd);
        [DllImport("libc")] private static extern int unlockpt(int fd);
        [DllImport("libc")] private static extern int ptsname_r(int fd, byte[] buf, IntPtr len);
        [DllImport("libc")] private static extern int symlink(string target, string linkpath);
        [DllImport("libc")] private static extern int unlink(string path);
        [DllImport("libc")] private static extern int close(int fd);
        [DllImport("libc")] private static extern IntPtr read(int fd, byte[] buf, IntPtr count);
        [DllImport("libc")] private static extern IntPtr write(int fd, byte[] buf, IntPtr count);
        [DllImport("libc")] private static extern int ioctl(int fd, IntPtr request, out int value);
        [DllImport("libc")] private static extern int tcgetattr(int fd, byte[] termios);
        [DllImport("libc")] private static extern int tcsetattr(int fd, int action, byte[] termios);
        [DllImport("libc")] private static extern void cfmakeraw(byte[] termios);
        [DllImport("libc")] private static extern uint cfgetospeed(byte[] termios);
        [DllImport("libc")] private static extern int cfsetspeed(byte[] termios, uint speed);

        /// <summary>
        /// IsOpened, Rts, Dtr, PortOpenAppPath and PortOpenAppId are never set after construction,
        /// so they always report a closed port, low lines, an empty path and id 0, whatever the
        /// program on the other end does.
        /// </summary>
        public bool IsOpened { get; private set; }
        public int HandleControl { get; private set; }
        public bool DeleteOnExit { get; set; }
        public int Parity { get; set; }
        public int StopBits { get; set; }
        public int Databits { get; set; } = 8;
        public int ControlHandShake { get; set; }
        public int FlowReplace { get; set; }
        public string PortOpenAppPath { get; private set; } = "";
        public bool Rts { get; private set; }
        public bool Dtr { get; private set; }
        public int PortOpenAppId { get; private set; }
        public bool IsCreated { get { return fd >= 0; } }
        public int CountVirtualPort { get { return Ports.Count; } }
        public int AccessMaskCount { get { return masks.Count; } }

        public int InCount
        {
            get
            {
                int count;
                return fd >= 0 && ioctl(fd, (IntPtr)FIONREAD, out count) == 0 ? count : 0;
            }
        }

        public int Baudrate
        {
            get
            {
                byte[] termios = new byte[256];
                if (fd < 0 || tcgetattr(fd, termios) != 0) return 0;
                uint code = cfgetospeed(termios);
                return code < 16 ? Speeds[code] : code - 0x1001 < HighSpeeds.Length ? HighSpeeds[code - 0x1001] : 0;
            }
            set
            {
                byte[] termios = new byte[256];
                int code = Array.IndexOf(Speeds, value);
                if (code < 0 && Array.IndexOf(HighSpeeds, value) >= 0) code = 0x1001 + Array.IndexOf(HighSpeeds, value);
                if (fd >= 0 && code >= 0 && tcgetattr(fd, termios) == 0 && cfsetspeed(termios, (uint)code) == 0) tcsetattr(fd, TCSANOW, termios);
            }
        }

        public bool CreatePort(string portName)
        {
            if (fd >= 0) return false;
            fd = posix_openpt(O_RDWR | O_NOCTTY | O_NONBLOCK);
            byte[] name = new byte[256];
            if (fd < 0 || grantpt(fd) != 0 || unlockpt(fd) != 0 || ptsname_r(fd, name, (IntPtr)name.Length) != 0)
            {
                Delete();
                return false;
            }
            // Raw: what either side writes reaches the other unchanged, and nothing is echoed.
            byte[] termios = new byte[256];
            tcgetattr(fd, termios);
            cfmakeraw(termios);
            tcsetattr(fd, TCSANOW, termios);
            link = "/dev/" + portName;
            unlink(link);
            if (symlink(Encoding.ASCII.GetString(name, 0, Array.IndexOf(name, (byte)0)), link) != 0)
            {
                Delete();
                return false;
            }
            lock (Ports) Ports.Add(portName);
            return true;
        }

        public bool Delete()
        {
            if (fd < 0) return false;
            close(fd);
            fd = -1;
            if (link != null)
            {
                unlink(link);
                lock (Ports) Ports.Remove(link.Substring(5));
                link = null;
            }
            return true;
        }

        public string EnumVirtualPort(int numberPort)
        {
            lock (Ports) return numberPort >= 0 && numberPort < Ports.Count ? Ports[numberPort] : "";
        }

        public object ReadArray(int count)
        {
            byte[] data = new byte[Math.Max(count, 0)];
            int n = fd >= 0 ? (int)read(fd, data, (IntPtr)data.Length) : 0;
            Array.Resize(ref data, Math.Max(n, 0));
            return data;
        }

        public int WriteArray(object buffer)
        {
            byte[] data = (byte[])buffer;
            return fd >= 0 ? Math.Max((int)write(fd, data, (IntPtr)data.Length), 0) : 0;
        }

        public unsafe int Write(ref byte buffer, int count)
        {
            byte[] data = new byte[count];
            fixed (byte* p = &buffer) Marshal.Copy((IntPtr)p, data, 0, count);
            return WriteArray(data);
        }

        public unsafe int Read(out byte buffer, ref int count)
        {
            byte[] data = (byte[])ReadArray(count);
            buffer = 0;
            fixed (byte* p = &buffer) Marshal.Copy(data, 0, (IntPtr)p, data.Length);
            count = data.Length;
            return data.Length;
        }

        public int WriteStr(string @string)
        {
            return WriteArray(Encoding.Default.GetBytes(@string));
        }

        public string ReadStr()
        {
            return Encoding.Default.GetString((byte[])ReadArray(InCount));
        }

        public bool SetLineControl(int stopBits, int parity, int wordLength)
        {
            StopBits = stopBits;
            Parity = parity;
            Databits = wordLength;
            return true;
        }

        public bool SetHandflow(uint controlHandShake, uint flowReplace, int xOnLimit, int xOffLimit)
        {
            ControlHandShake = (int)controlHandShake;
            FlowReplace = (int)flowReplace;
            return true;
        }

        public bool AppendAccessMask(string mask, bool access)
        {
            masks.Add(new KeyValuePair<string, bool>(mask, access));
            return true;
        }

        public bool InsertAccessMask(string mask, bool access, int pos)
        {
            if (pos < 0 || pos > masks.Count) return false;
            masks.Insert(pos, new KeyValuePair<string, bool>(mask, access));
            return true;
        }

        public bool GetAccessMask(int pos, out string mask, out bool access)
        {
            bool found = pos >= 0 && pos < masks.Count;
            mask = found ? masks[pos].Key : "";
            access = found && masks[pos].Value;
            return found;
        }

        public bool DeleteAccessMask(int pos)
        {
            if (pos < 0 || pos >= masks.Count) return false;
            masks.RemoveAt(pos);
            return true;
        }

        public bool ClearAccessMask()
        {
            masks.Clear();
            return true;
        }

        /// <summary>
        /// These setters, like ResetBus below, return true but change nothing on the
        /// pseudo-terminal, so the other program sees no modem-line, break, timeout, wiring or
        /// special-character change.
        /// </summary>
        public bool SetDSR(bool dsr) { return true; }
        public bool SetCTS(bool cts) { return true; }
        public bool SetRING(bool ring) { return true; }
        public bool SetDCD(bool dcd) { return true; }
        public bool SetBreak(bool @break) { return true; }
        public bool SetChars(sbyte eofChar, sbyte errorChar, sbyte breakChar, sbyte eventChar, sbyte xOnChar, sbyte xOffChar) { return true; }
        public bool SetTimeouts(int readIntervalTimeout, int readTotalTimeoutMultiplier, int readTotalTimeoutConstant, int writeTotalTimeoutMultiplier, int writeTotalTimeoutConstant) { return true; }
        public bool SetStrictBaudrate(bool strictBaudrate) { return true; }
        public bool SetWiring(int dtr, int rts, int out1, int out2) { return true; }
        public bool PurgeQueue() { ReadArray(InCount); return true; }
        public bool ResetBus() { return true; }
        /// <summary>
        /// Attach always fails here without trying to reach an existing port.
        /// </summary>
        public bool Attach(string portName) { return false; }
    }
}
