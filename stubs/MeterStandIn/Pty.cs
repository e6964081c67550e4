// Stand-in for a serial cable: a Linux pseudo-terminal whose master side the stand-ins serve;
// programs open its slave side as their serial port (a COM<n> symlink to it).
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace MeterStandIn
{
    public sealed class Pty : IDisposable
    {
        const int O_RDWR = 2, O_NOCTTY = 0x100, POLLIN = 1;
        [DllImport("libc", SetLastError = true)] static extern int posix_openpt(int flags);
        [DllImport("libc", SetLastError = true)] static extern int grantpt(int fd);
        [DllImport("libc", SetLastError = true)] static extern int unlockpt(int fd);
        [DllImport("libc", SetLastError = true)] static extern int ptsname_r(int fd, byte[] buf, nint len);
        [DllImport("libc", SetLastError = true)] static extern int open(string path, int flags);
        [DllImport("libc", SetLastError = true)] static extern int close(int fd);
        [DllImport("libc", SetLastError = true)] static extern nint read(int fd, byte[] buf, nint count);
        [DllImport("libc", SetLastError = true)] static extern nint write(int fd, byte[] buf, nint count);
        [DllImport("libc", SetLastError = true)] static extern int poll(ref PollFd fds, nuint nfds, int timeout);
        [DllImport("libc")] static extern int tcgetattr(int fd, byte[] termios);
        [DllImport("libc")] static extern int tcsetattr(int fd, int action, byte[] termios);
        [DllImport("libc")] static extern void cfmakeraw(byte[] termios);

        [StructLayout(LayoutKind.Sequential)]
        struct PollFd { public int fd; public short events; public short revents; }

        readonly int master, slave;
        volatile bool disposed;
        public readonly string SlavePath;

        /// <summary>Opens a pty pair in raw mode. The slave stays open here too, so the master does
        /// not fail while no program has the port open.</summary>
        public Pty()
        {
            master = posix_openpt(O_RDWR | O_NOCTTY);
            if (master < 0 || grantpt(master) != 0 || unlockpt(master) != 0) throw new IOException("no pty: errno " + Marshal.GetLastWin32Error());
            byte[] name = new byte[128];
            if (ptsname_r(master, name, name.Length) != 0) throw new IOException("ptsname failed");
            SlavePath = Encoding.ASCII.GetString(name, 0, Array.IndexOf(name, (byte)0));
            slave = open(SlavePath, O_RDWR | O_NOCTTY);
            byte[] t = new byte[256];
            foreach (int fd in new[] { master, slave })
            {
                tcgetattr(fd, t);
                cfmakeraw(t);
                tcsetattr(fd, 0, t);
            }
        }

        /// <summary>The master side as a stream; Read waits for data and returns 0 once disposed.</summary>
        public Stream Stream { get { return new MasterStream(this); } }

        readonly object gate = new object();

        /// <summary>Closes the pair once no read is under way, so a reader never reads a reused fd.</summary>
        public void Dispose()
        {
            if (disposed) return;
            disposed = true;
            lock (gate)
            {
                close(slave);
                close(master);
            }
        }

        /// <summary>
        /// Disposing this stream does not close the pty's descriptors, unlike a FileStream, which
        /// closes its handle; only Pty.Dispose closes them.
        /// </summary>
        sealed class MasterStream : Stream
        {
            readonly Pty pty;
            public MasterStream(Pty pty) { this.pty = pty; }
            public override int Read(byte[] buffer, int offset, int count)
            {
                byte[] tmp = new byte[count];
                while (true)
                {
                    lock (pty.gate)
                    {
                        // After the pty is disposed, Read gives 0 instead of throwing
                        // ObjectDisposedException as a closed FileStream does.
                        if (pty.disposed) return 0;
                        PollFd p = new PollFd { fd = pty.master, events = POLLIN };
                        if (poll(ref p, 1, 100) <= 0) continue;
                        long n = read(pty.master, tmp, count);
                        if (n <= 0) continue; // EIO while the slave is being reopened
                        Array.Copy(tmp, 0, buffer, offset, (int)n);
                        return (int)n;
                    }
                }
            }
            public override void Write(byte[] buffer, int offset, int count)
            {
                byte[] tmp = new byte[count];
                Array.Copy(buffer, offset, tmp, 0, count);
                // Once the pty is disposed, a write is dropped with no error, whereas a FileStream
                // throws ObjectDisposedException after it is closed.
                lock (pty.gate)
                    if (!pty.disposed && write(pty.master, tmp, count) != count) throw new IOException("pty write failed");
            }
            public override void Flush() { }
            public override bool CanRead { get { return true; } }
            public override bool CanWrite { get { return true; } }
            public override bool CanSeek { get { return false; } }
            public override long Length { get { throw new NotSupportedException(); } }
            public override long Position { get { throw new NotSupportedException(); } set { throw new NotSupportedException(); } }
            public override long Seek(long o, SeekOrigin s) { throw new NotSupportedException(); }
            public override void SetLength(long v) { throw new NotSupportedException(); }
        }
    }
}
