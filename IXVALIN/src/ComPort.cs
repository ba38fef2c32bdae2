using System;
using System.Linq;
using System.Text;
using System.IO.Ports;
using System.Threading;

namespace IXVALIN
{
    // Communication Port (COM), Serial Port
    public class ComPort : System.IO.Ports.SerialPort
    {
        public string DisplayName { get; set; }
        public string Tag { get; set; }

        // Port names ordered by their number (COM2 before COM10).
        public static string[] OrderedPortNames()
        {
            int portNumber;
            // A name with no digits after the first three characters sorts as 0, so such names
            // come first; OrderBy is stable, so ties keep the order GetPortNames returned.
            return GetPortNames()
                .OrderBy(name => name.Length > 3 && int.TryParse(name.Substring(3), out portNumber) ? portNumber : 0)
                .ToArray();
        }

        public static bool IsAvailable { get { return GetPortNames().Length > 0; } }

        // Mono's SerialPort does not implement DiscardNull and throws NotImplementedException when
        // it is set; the value is handed on where the runtime implements it.
        public new bool DiscardNull
        {
            get { return base.DiscardNull; }
            set { try { base.DiscardNull = value; } catch (NotImplementedException) { } }
        }

        public ComPort() { }
        public ComPort(string portName) : base(portName) { }
        public ComPort(string portName, int baudRate) : base(portName, baudRate) { }
        public ComPort(string portName, int baudRate, System.IO.Ports.Parity parity) :
            base(portName, baudRate, parity) { }
        public ComPort(string portName, int baudRate, System.IO.Ports.Parity parity, int dataBits) :
            base(portName, baudRate, parity, dataBits) { }
        public ComPort(string portName, int baudRate, System.IO.Ports.Parity parity, int dataBits, System.IO.Ports.StopBits stopBits) :
            base(portName, baudRate, parity, dataBits, stopBits) { }

        #region READ

        internal bool
            _doReadAllBytes = false;
        internal int
            _readAllBytesReadPos = 0,
            _readAllBytesReadByte = 0;
        internal byte[]
            _temp = new byte[1];
        // Read all bytes and return the number of bytes read.
        // Useful if the amount of bytes to read is unknown.
        public int ReadAllBytes()
        {
            // The shared one-byte _temp is too short whenever more than one byte is pending; the call
            // then reads into a new array, and only the count comes back.
            return ReadAllBytes(_temp);
        }

        // Read all bytes and return the number of bytes read.
        // Useful if the amount of bytes to read is unknown.
        public int ReadAllBytes(byte[] buffer)
        {
            #region BIG TRY
            try
            {
                if (BytesToRead <= 0) { return 0; }
                // A caller's array that holds all the pending bytes is filled; a null or shorter one
                // is replaced with a new array twice their count, which the caller does not see.
                if (buffer == null || buffer.Length < BytesToRead)
                { buffer = new byte[BytesToRead * 2]; }
            }
            catch (Exception)
            {
                return -1;
            }
            #endregion

            #region Read
            _doReadAllBytes = true; // Read by Default.
            _readAllBytesReadPos = 0;
            ClearBuffer(buffer); // Init buffer to zeros.

            while (_doReadAllBytes)
            {
                try
                {
                    if (BytesToRead <= 0 || _readAllBytesReadPos >= buffer.Length) { _doReadAllBytes = false; continue; }


                    // ReadByte blocks until a byte arrives or ReadTimeout expires; the loop checks
                    // BytesToRead first so that it stops once the pending bytes run out and does
                    // not wait for more, or once the buffer is full, leaving later bytes pending.
                    _readAllBytesReadByte = ReadByte();

                    // ReadByte returns -1 at end of stream; the position is still advanced, so the
                    // returned count includes that failed read.
                    if (_readAllBytesReadByte < 0 || _readAllBytesReadByte > 255)
                    { _doReadAllBytes = false; }
                    else
                    { buffer[_readAllBytesReadPos] = (byte)_readAllBytesReadByte; }

                    _readAllBytesReadPos++;
                }
                catch (TimeoutException) 
                { _doReadAllBytes = false; continue; }

                    #region BIG CATCH ALL the 'quitting' bug
                    catch (Exception)
                {
                    _doReadAllBytes = false; continue;
                }
                #endregion
            }
            #endregion

            return _readAllBytesReadPos;
        }

        internal bool
            _readToDoRead = false;
            internal int
                _readToWaitCount = 0,
                _readToBytesRead = 0,
                _readToByte = 0;
        // Read to a certain byte OR for a maximum number of bytes, whichever comes first.
        public int ReadTo(byte[] buffer, byte readToByte)
        { return ReadTo(buffer, readToByte, buffer.Length); }

        // Read to a certain byte OR for a maximum number of bytes, whichever comes first.
        public int ReadTo(byte[] buffer, byte readToByte, int maxBytesToRead)
        { return ReadTo(buffer, readToByte, maxBytesToRead, (10 * 100)); }

        // Read to a certain byte OR for a maximum number of bytes, whichever comes first.
        public int ReadTo(byte[] buffer, byte readToByte, int maxBytesToRead, int timeoutMillisecs)
        {
            #region Ensure Buffer Exists
            // A null buffer is replaced with a new local array; a shorter one caps the read at
            // its length.
            if (buffer == null || buffer.Length < maxBytesToRead)
            { if (buffer != null) maxBytesToRead = buffer.Length; else buffer = new byte[maxBytesToRead]; }
            #endregion

            #region Read
            _readToDoRead = true;
            _readToBytesRead = 0;
            _readToWaitCount = 0;

            ClearBuffer(buffer); // Init buffer to zeros.

            while (_readToDoRead)
            {
                #region NORMAL 'quitting' CASE
                if (_readToBytesRead >= maxBytesToRead)
                { _readToDoRead = false; continue; }
                #endregion

                try
                {
                    _readToByte = BytesToRead > 0 ? ReadByte() : -1;

                    if (_readToByte > -1 && _readToByte < 256)
                    {
                        // Each received byte resets the counter, so the timeout measures silence
                        // between bytes, not the total read time.
                        _readToWaitCount = 0;

                        // The terminating byte is stored and counted in the return value.
                        if ((byte)_readToByte == readToByte)
                        {
                            // The terminating byte is counted too.
                            buffer[_readToBytesRead] = (byte)_readToByte;
                            _readToBytesRead++;
                            _readToDoRead = false; continue;
                        }

                        // Else.
                        buffer[_readToBytesRead] = (byte)_readToByte;
                        _readToBytesRead++;
                    }
                    else
                    {
                        // The wait counter advances while no byte is pending, 10 ms per step.
                        // With the default of 1000 ms the loop gives up after 101 sleeps, about
                        // 1010 ms. Any timeout below 10 ms stops at the first empty read.
                        if (_readToWaitCount > timeoutMillisecs / 10 || timeoutMillisecs < 10)
                        {
                            _readToWaitCount = 0;

                            _readToDoRead = false; continue;
                        }

                        System.Threading.Thread.Sleep(10);
                        _readToWaitCount++;
                    }
                }

                #region CATCH ALL 'quitting' bug
                catch (Exception)
                {
                    // Any exception, such as a closed port, ends the read and returns the count
                    // gathered so far.
                    _readToDoRead = false; continue;
                }
                #endregion
            }
            #endregion

            return _readToBytesRead;
        }

        // Read to a certain byte OR for a maximum number of bytes, whichever comes first.
        public int ReadTo(byte[] buffer, char readToChar)
        { return ReadTo(buffer, readToChar, buffer.Length); }

        // Read to a certain byte OR for a maximum number of bytes, whichever comes first.
        public int ReadTo(byte[] buffer, char readToChar, int maxBytesToRead)
        { return ReadTo(buffer, readToChar, maxBytesToRead, (10 * 100)); }

        // Read to a certain byte OR for a maximum number of bytes, whichever comes first.
        public int ReadTo(byte[] buffer, char readToChar, int maxBytesToRead, int timeoutMillisecs)
        {
            #region Ensure Buffer Exists
            if (buffer == null || buffer.Length < maxBytesToRead)
            { if (buffer != null) maxBytesToRead = buffer.Length; else buffer = new byte[maxBytesToRead]; }
            #endregion

            #region Read
            _readToDoRead = true;
            _readToBytesRead = 0;
            _readToWaitCount = 0;

            ClearBuffer(buffer); // Init buffer to zeros.

            while (_readToDoRead)
            {
                #region NORMAL 'quitting' CASE
                if (_readToBytesRead >= maxBytesToRead)
                { _readToDoRead = false; continue; }
                #endregion

                #region BIG TRY
                try
                {
                    #region Are We Open?
                    // Checked on every pass, so closing the port from elsewhere ends the loop
                    // without an exception.
                    if (!IsOpen) { _readToDoRead = false; continue; }
                    #endregion


                    _readToByte = BytesToRead > 0 ? ReadByte() : -1;

                    if (_readToByte > -1 && _readToByte < 256)
                    {
                        #region We received a byte.
                        _readToWaitCount = 0;

                        // The char is cast to a byte, so only its low 8 bits are compared;
                        // characters above 255 match the byte with the same low bits.
                        if ((byte)_readToByte == (byte)readToChar)
                        {
                            // Unlike the byte overload, the terminator is neither stored nor
                            // counted here.
                            _readToDoRead = false; continue;
                        }

                        buffer[_readToBytesRead] = (byte)_readToByte;
                        _readToBytesRead++;
                        #endregion
                    }
                    #region We did NOT receive a byte
                    else
                    {
                        if (_readToWaitCount > timeoutMillisecs / 10 || timeoutMillisecs < 10)
                        {
                            _readToWaitCount = 0;
                            _readToDoRead = false; continue;
                        }

                        System.Threading.Thread.Sleep(10);
                        _readToWaitCount++;
                        continue;
                    }
                    #endregion
                }
                #endregion


                #region CATCH ALL 'quitting' bug
                catch (Exception)
                {
                    _readToDoRead = false; continue;
                }
                #endregion
            }
            #endregion

            return _readToBytesRead;
        }

        #endregion

        /// <summary>
        /// bitNumber 0 is the least significant bit; for example GetBit(0x05, 2) is true.
        /// </summary>
        public bool GetBit(byte b, int bitNumber) { return ((b & (1 << bitNumber)) != 0); }


        #region SEND

        // Derivitive of : Send(byte[] buffer)
        public bool Send(byte[] buffer, int offset, int length, int sleepBetweenBytesSent)
        {
            #region sendASAP -> No Sleeps
            // A zero or negative delay writes the whole range in one call; a positive delay writes
            // one byte at a time.
            if (sleepBetweenBytesSent <= 0)
            {
                try
                {
                    Write(buffer, offset, length);
                    return true;
                }
                catch (Exception) { return false; }
            }
            #endregion

            #region sendSlow -> Sleeps Between Bytes
            // Send 1 byte at a time.
            // Make sure we sleep for X milliseconds after sending each byte w/ argument 'sleepBetweenBytesSent'
            int pos = 0;
            // The whole array is walked and only indexes in [offset, offset + length) are written,
            // so a range past the end of the array sends just the bytes that exist and still
            // returns true.
            foreach (byte data in buffer)
            {
                if (pos >= offset && pos < offset + length)
                {
                    try
                    {
                        Write(buffer, pos, 1);

                        // Also sleeps after the last byte, so a slow send takes about length ×
                        // delay milliseconds.
                        if (sleepBetweenBytesSent > 0)
                            Thread.Sleep(sleepBetweenBytesSent);
                    }
                    catch (Exception) { return false; }
                }
                pos++;
            }

            return true;
            #endregion
        }

        // Derivitive of : Send(byte[] buffer)
        public bool Send(byte[] data, int offset, int length)
        { return Send(data, offset, length, 0); }

        // Additional Send Call. Necessary if we want to send bytes with Zeros.
        // Streaming a byte[] should include ZERO's! Using string, a Zero(terminates a string). 
        public bool Send(byte[] buffer, int sleepBetweenBytesSent)
        { return Send(buffer, 0, buffer.Length, sleepBetweenBytesSent); }

        public bool Send(byte[] buffer)
        { return Send(buffer, 0, buffer.Length); }


        // Send a string to serial.
        public bool Send(string data)
        {
            try
            {
                // Sending a string on a closed port returns false instead of throwing.
                if (IsOpen)
                {
                    Write(data);
                    return true;
                }
                else
                    return false;
            }
            catch (Exception) { return false; }
        }


        public byte[] SendAndRead(byte[] buffer) { return SendAndRead(buffer, buffer.Length); }
        public byte[] SendAndRead(byte[] buffer, int recvLength)
        { return SendAndRead(buffer, recvLength, (100 * 10)); }
        public byte[] SendAndRead(byte[] buffer, int recvLength, int waitForDataTimeout)
        { return SendAndRead(buffer, recvLength, waitForDataTimeout, 0); }
        public byte[] SendAndRead(byte[] buffer, int recvLength, int waitForDataTimeout, int sleepBetweenBytesSent)
        {
            // The returned array always has recvLength bytes; any that were not received stay
            // zero, and on a send failure all of them are zero.
            byte[] returnBuffer = new byte[recvLength];
            ClearBuffer(returnBuffer);
            #region Send
            if (Send(buffer, sleepBetweenBytesSent))
                #region Read
            {
                if (waitForDataTimeout > 0) WaitForDataToBecomeAvailable(recvLength, waitForDataTimeout);

                // Read may return fewer bytes than recvLength, and that count is dropped, so
                // callers cannot tell trailing received zeros from missing data.
                try { Read(returnBuffer, 0, recvLength); }
                catch (Exception) { return returnBuffer; }
            }
            #endregion
            #endregion

            return returnBuffer;
        }


        public void WaitForDataToBecomeAvailable(int length, int maxWaitMillisecs)
        {
            if (maxWaitMillisecs > 0)
            {
                int count = 0;

                try
                {
                    bool doWait = true;
                    // The loop ends once length bytes are pending, the port closes, or the counter
                    // passes maxWaitMillisecs / 10. The check runs before the sleep, so a 1000 ms
                    // limit allows 102 sleeps, about 1020 ms.
                    while (doWait && IsOpen && BytesToRead < length)
                    {
                        // The loop stops on the pass after the limit is reached, because doWait is
                        // checked only at the top of the loop.
                        if (count > (maxWaitMillisecs / 10)) { doWait = false; }

                        Thread.Sleep(10);
                        count++;
                    }
                }
                catch (Exception) { }
            }
        }


        // Send & Read To A Specific Character.
        public string SendAndReadTo(string send, string readTo)
        { return SendAndReadTo(send, readTo, (100 * 10), false); }

        public string SendAndReadTo(string send, string readTo, bool appendReadTo)
        { return SendAndReadTo(send, readTo, (10 * 100), appendReadTo); }

        // Maximum milliseconds to wait for data before reading.  -1 for no delay.
        public string SendAndReadTo(string send, string readTo, int waitToReadMillisecs)
        { return SendAndReadTo(send, readTo, waitToReadMillisecs, false); }

        // Maximum milliseconds to wait for data before reading.  -1 for no delay.
        public string SendAndReadTo(string send, string readTo, int waitToReadMillisecs, bool appendReadTo)
        {
            if (Send(send))
            {
                if (waitToReadMillisecs > 0)
                    WaitForDataToBecomeAvailable(1, waitToReadMillisecs);

                try
                {
                    // The wait only looks for a single byte; if nothing has arrived by then, an
                    // empty string comes back instead of a blocking ReadTo.
                    if (BytesToRead > 0)
                    {
                        if (appendReadTo)
                        { return ReadTo(readTo) + readTo; }
                        else
                        { return ReadTo(readTo); }
                    }
                }
                catch { return ""; }
            }

            return "";
        }

        // Send A String & Return A String w/ A Wait Time.
        /// <summary>
        ///  1.) String & 2.) Return w/ Wait in milliseconds.
        /// </summary>
        /// <returns>string</returns>
        public string SendAndRead(string send, int waitToReadMillisecs)
        { return SendAndRead(send, 1, waitToReadMillisecs); }

        // Maximum milliseconds to wait for data before reading.  -1 for no delay.
        public string SendAndRead(string send, int minBytesToRead, int waitToReadMillisecs)
        {
            if (Send(send))
            {
                #region Sleep

                if (waitToReadMillisecs > 0)
                    WaitForDataToBecomeAvailable(minBytesToRead, waitToReadMillisecs);

                #endregion

                #region Try Ready Existing

                // ReadExisting returns whatever is pending right now, which may be more or less
                // than minBytesToRead.
                try { return ReadExisting(); }
                catch { return ""; }
                #endregion
            }
            else
                return "";
        }


        public int SendAndRead(byte[] send, int offset, int length, byte[] read, int readOffset, int readLength)
        { return SendAndRead(send, offset, length, read, readOffset, readLength, ReadTimeout); }

        public int SendAndRead(byte[] send, int offset, int length, byte[] read, int readOffset, int readLength, int maxWaitForDataMillisecs)
        {
            if (Send(send, offset, length))
            {
                if (maxWaitForDataMillisecs > 0)
                    WaitForDataToBecomeAvailable(readLength, maxWaitForDataMillisecs);

                // Returns the number of bytes Read actually delivered, which may be fewer than
                // readLength; -1 means the send or the read failed.
                try { return Read(read, readOffset, readLength); }
                catch { return -1; }
            }
            else
                return -1;
        }

        #endregion


        #region HARDWARE PINS (short/LONG names)

        #region Contact Pin Descriptions
        /*
         * 3: TX — transmit data (serial out).
         * 2: RX - receive data (serial in).
         * 5: GND - zero voltage reference.
         * 
         * 7: RTS - request to send.
         * 8: CTS - clear to send.
         * 
         * 4: DTR - data terminal ready.
         * 6: DSR - data set ready.
         * 
         * 
         * 1: DCD - data carrier detect.
         * 
         * 9: RIN - ring indicator.
         */
        #endregion

        #region Read INs
        /// <summary>
        /// (First Pin) : Data Carrier Detect.  Data Established.  
        /// </summary>
        /// <returns></returns>
        public bool PinOne { get { return CDHolding; } }

        // Receive Data
        public bool PinTwo { get { return true; } }


        #endregion


        #region Write OUTs
        /// <summary>
        /// (Third Pin) : TX - Transmit Data (break state)
        /// </summary>
        /// <returns></returns>
        public bool PinThree { get { return BreakState; } set { BreakState = value; } } // Transmitt Data

        /// <summary>
        /// (Fourth Pin) : DTR - Data Terminal
        /// </summary>
        /// <returns></returns>
        public bool PinFour { get { return DtrEnable; } set { DtrEnable = value; } }

        // System Common (Ground)
        public bool PinFive { get { return true; } }

        // DSR - Data Set Ready
        public bool PinSix { get { return DsrHolding; } }

        /// <summary>
        /// (Seventh Pin) : RTS - Request To Send(FlowControl)
        /// </summary>
        /// <returns></returns>
        public bool PinSeven { get { return RtsEnable; } set { RtsEnable = value; } }

        /// <summary>
        /// (Eigth Pin) : CTS-Clear To Send(FlowControl)
        /// </summary>
        /// <returns></returns>
        public bool PinEight { get { return CtsHolding; } }
        #endregion

        #endregion


        #region Buffering Functions

        private object _clearBufferLock = new object();

        public void ClearBuffer(byte[] data)
        {
            // The lock only keeps two ClearBuffer calls on this port from overlapping; it does not
            // guard the read or write paths.
            lock (_clearBufferLock)
            {
                #region Clear Return Buffer (returnData)
                for (int count = 0; count < data.Length; count++)
                {
                    data[count] = 0;
                }
                #endregion
            }
        }

        #endregion


        #region Hex String Functions

        /// <summary>
        /// String "FFAAC2" Returns Bytes.
        /// </summary>
        public static byte[] HexStringToByteArray(String s)
        {
            // Spaces are removed first, so "FF AA C2" and "FFAAC2" both give three bytes. With an
            // odd length the last Substring call fails, and any non-hex pair makes Convert.ToByte
            // throw.
            s = s.Replace(" ", "");
            byte[] buffer = new byte[s.Length / 2];
            for (int i = 0; i < s.Length; i += 2)
                buffer[i / 2] = Convert.ToByte(s.Substring(i, 2), 16);
            return buffer;
        }

        public static string ByteArrayToHexString(byte[] data, int length)
        {
            int pos = 0;
            // Three characters per byte: for example, the bytes 0x0A and 0xFF become "0A FF " with
            // a trailing space.
            StringBuilder dataAsString = new StringBuilder((data.Length * 3)); // x3 for a space in between bytes.

            foreach (var element in data)
            {
                // Bytes at or beyond length are skipped; a length larger than the array simply
                // converts the whole array.
                if (pos < length)
                {
                    dataAsString.Append(
                        (Convert.ToString(element, 16)).PadLeft(2, '0').PadRight(3, ' '));
                }

                pos++;
            }

            return dataAsString.ToString().ToUpper();
        }

        public static string ByteArrayToHexString(byte[] data)
        {
            return ByteArrayToHexString(data, data.Length);
        }

        #endregion
    }
}
