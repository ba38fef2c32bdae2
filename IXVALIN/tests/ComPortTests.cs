/*
 * Tests run ComPort against a Python script from stubs/ that answers on a serial device at 19200
 * baud. The Radio fixture starts the script once for the test class and ends it on disposal.
 * Parallel runs are turned off because every test opens the same port.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace IXVALIN.Tests
{
    // The radio stand-in of stubs/, a TS-480 listening at 19200 baud, as the serial peer.
    public sealed class Radio : IDisposable
    {
        public const string PortName = "/dev/ttyUSB0";
        private readonly Process radio;

        public Radio()
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            // Climbs from the build output folder toward the root until one holds stubs/radio.py.
            while (!File.Exists(Path.Combine(folder, "stubs", "radio.py")))
                folder = Path.GetDirectoryName(folder.TrimEnd('/'));
            // Each fixture passes the script its own state path, named from a new GUID in the temp
            // folder.
            string state = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".state");
            radio = Process.Start("python3", $"\"{Path.Combine(folder, "stubs", "radio.py")}\" --model TS-480 --speed 19200 --state \"{state}\" --port {PortName}");
            // Polls up to 300 times at 100 ms, about 30 s, for the device file, and goes on even
            // if it never appears.
            for (int wait = 0; !File.Exists(PortName) && wait < 300; wait++)
                Thread.Sleep(100);
        }

        public void Dispose()
        {
            // Sends SIGTERM through kill and then waits for the script itself to exit.
            Process.Start("kill", "-TERM " + radio.Id).WaitForExit();
            radio.WaitForExit();
        }
    }

    public class ComPortTests : IClassFixture<Radio>
    {
        private static ComPort Open(int baudRate = 19200)
        {
            // A finite ReadTimeout makes blocking calls such as ReadTo(string) throw after a
            // second instead of hanging.
            var port = new ComPort(Radio.PortName, baudRate) { ReadTimeout = 1000 };
            port.Open();
            return port;
        }

        [Fact]
        public void OrderedPortNamesListsTheRadiosPort()
        {
            Assert.Contains(Radio.PortName, ComPort.OrderedPortNames());
        }

        [Fact]
        public void SendAndReadToReturnsTheReplyWithoutOrWithItsTerminatorAndNothingFromASilentRadio()
        {
            using (var port = Open())
            {
                // SerialPort.ReadTo consumes the terminator without returning it, so it appears
                // only when appendReadTo is true.
                Assert.Equal("ID020", port.SendAndReadTo("ID;", ";"));
                Assert.Equal("ID020;", port.SendAndReadTo("ID;", ";", true));
            }
            // At 9600 baud against a peer at 19200 no reply byte is expected, so the 300 ms wait
            // ends with nothing pending and the result is empty.
            using (var port = Open(9600))
                Assert.Equal("", port.SendAndReadTo("ID;", ";", 300));
        }

        [Fact]
        public void ReadToCountsATerminatorByteButNotATerminatorChar()
        {
            using (var port = Open())
            {
                var buffer = new byte[16];
                port.Send("ID;");
                // The byte overload stores and counts the ';', giving 6.
                Assert.Equal(6, port.ReadTo(buffer, (byte)';'));
                Assert.Equal("ID020;", Encoding.ASCII.GetString(buffer, 0, 6));
                port.Send("MF;");
                Assert.Equal(3, port.ReadTo(buffer, ';'));
                // The char overload neither stores nor counts ';', and ClearBuffer zeroed the
                // buffer, so index 3 reads as '\0'.
                Assert.Equal("MF0\0", Encoding.ASCII.GetString(buffer, 0, 4));
            }
        }

        [Fact]
        public void ReadToGivesUpAfterItsOwnTimeoutWhenTheReadTimeoutIsInfinite()
        {
            // No ReadTimeout is set here, so it stays infinite; the ReadTo overloads call ReadByte
            // only while bytes are pending and stop through their own 10 ms wait counter.
            using (var port = new ComPort(Radio.PortName, 9600))
            {
                port.Open();
                port.Send("ID;");
                var buffer = new byte[16];
                var reads = new Thread(() => { port.ReadTo(buffer, (byte)';', 16, 300); port.ReadTo(buffer, ';', 16, 300); }) { IsBackground = true };
                reads.Start();
                Assert.True(reads.Join(5000));
            }
        }

        [Fact]
        public void ReadAllBytesFillsTheCallersBuffer()
        {
            using (var port = Open())
            {
                port.Send("ID;");
                // ReadAllBytes stops as soon as BytesToRead is zero, so the reply must already be
                // pending.
                port.WaitForDataToBecomeAvailable(6, 1000);
                var buffer = new byte[64];
                Assert.Equal(6, port.ReadAllBytes(buffer));
                Assert.Equal("ID020;", Encoding.ASCII.GetString(buffer, 0, 6));
            }
        }

        [Fact]
        public void SendAndReadReturnsAStringAfterAWaitAndBytesAtAFixedLength()
        {
            using (var port = Open())
            {
                Assert.Equal("ID020;", port.SendAndRead("ID;", 6, 1000));
                // The result always has the requested 8 bytes; the two that were not received stay
                // zero.
                Assert.Equal(Encoding.ASCII.GetBytes("ID020;\0\0"), port.SendAndRead(Encoding.ASCII.GetBytes("ID;"), 8, 300));
            }
        }

        [Fact]
        public void SendPacesTheBytesItSends()
        {
            using (var port = Open())
            {
                var clock = Stopwatch.StartNew();
                Assert.True(port.Send(Encoding.ASCII.GetBytes("ID;"), 50));
                // Each of the 3 bytes is followed by a 50 ms sleep, so the call takes at least 150
                // ms.
                Assert.InRange(clock.ElapsedMilliseconds, 150, 1000);
                Assert.Equal("ID020", port.ReadTo(";"));
            }
        }
    }

    public class ConversionTests
    {
        [Fact]
        public void HexStringToByteArrayIgnoresSpaces()
        {
            Assert.Equal(new byte[] { 0xFF, 0xAA, 0xC2 }, ComPort.HexStringToByteArray("FF AAC2"));
        }

        [Fact]
        public void ByteArrayToHexStringConvertsTheFirstLengthBytes()
        {
            Assert.Equal("0A FF ", ComPort.ByteArrayToHexString(new byte[] { 0x0A, 0xFF, 0x01 }, 2));
        }

        [Fact]
        public void GetBitCountsFromTheLeastSignificantBit()
        {
            var port = new ComPort();
            Assert.True(port.GetBit(0x05, 2));
            Assert.False(port.GetBit(0x05, 1));
        }
    }
}
