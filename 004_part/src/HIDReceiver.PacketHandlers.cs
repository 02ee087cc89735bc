/*
 * Decodes raw HID input reports, read through byte pointers at fixed offsets, into strings,
 * properties and event arguments for the receiver. Most handlers read a six-character ASCII sender
 * serial at bytes 3–8, an index or value at bytes 9–10 and a 16-byte payload from byte 11, and tag
 * each event with serialNumber, which BuildSerialNumber stores. Multi-packet transfers are
 * reassembled per sender serial in oLargePackets: an index-0 header sets FinalLength and sizes the
 * buffer, data packets must follow the last accepted index held in PacketCount, which becomes -1
 * once the sequence breaks, and a closing marker validates the collected data before an event is
 * raised and the entry is dropped. The legacy polling path instead gathers free text across calls
 * in IRBuffer, and BuildNXTTestSend queues 36-byte reply frames on oMessages and remembers
 * finished transfers in oLastLargeSend.
 */
using System;

partial class HIDReceiver
{
    #region "Packet handlers"

    /// <summary>
    /// Reads the receiver's own serial as six ASCII characters from bytes 3–8 and stores it as text
    /// in serialNumber and DalveRix.HIDDevice.ActiveSerialNumber, and as the hexadecimal value of
    /// that text in SerialBuffer. The other handlers attach serialNumber to the events they raise.
    /// </summary>
    private unsafe void BuildSerialNumber(byte* report)
    {
        const int nBytes = 6; /* Set so buffer size is same as message size */
        var cBuffer = new byte[nBytes];
        cBuffer[0] = report[3];
        cBuffer[1] = report[4];
        cBuffer[2] = report[5];
        cBuffer[3] = report[6];
        cBuffer[4] = report[7];
        cBuffer[5] = report[8];

        string ActiveSerialNumber = System.Text.Encoding.ASCII.GetString(cBuffer, 0, nBytes);
        serialNumber = System.Text.Encoding.ASCII.GetString(cBuffer, 0, nBytes);

        // Parses the six characters as base 16, so "00A1F3" gives 41459. Any non-hex character
        // makes Convert throw FormatException after serialNumber has been replaced but before
        // SerialBuffer and ActiveSerialNumber are updated.
        int iResult = Convert.ToInt32(serialNumber, 16);
        SerialBuffer = iResult;
        DalveRix.HIDDevice.ActiveSerialNumber = ActiveSerialNumber;
    }

    /// <summary>
    /// Accumulates text that may span several reports in IRBuffer, with IRBufferCount as the fill
    /// level and -1 meaning the buffer has not been created yet. Unlike the other handlers it
    /// copies from byte 0 of the report and takes length - 2 bytes. A finished message is either a
    /// "$" pattern, raised through SingleDigitTestData once enough bytes are in, or a six-character
    /// serial plus one character, raised through ReceiverResponse straight away.
    /// </summary>
    private unsafe void BuildLegacyPollingMessage(byte* report, int length)
    {
        if (IRBufferCount == -1)
        {
            IRBuffer = new byte[512];
            IRBufferCount = 0;
        }

        var s = System.Text.Encoding.ASCII;
        int i = 0;
        while (i < length - 2)
        {
            int j = IRBufferCount;
            // The write index is the fill level plus the loop position; when it reaches capacity
            // the buffer doubles and the existing bytes are carried over, so text gathered from
            // earlier reports is kept.
            if (j + i >= IRBuffer.Length)
            {
                var grown = new byte[IRBuffer.Length * 2];
                Array.Copy(IRBuffer, grown, IRBuffer.Length);
                IRBuffer = grown;
            }
            IRBuffer[j + i] = report[i];
            // A "!" anywhere in the report discards everything gathered so far, including earlier
            // reports, and returns before the fill level is advanced.
            if (IRBuffer[j + i] == '!')
            {
                IRBufferCount = 0;
                return;
            }

            ++i;
        }

        // The fill level only moves after the whole report is copied, which is why the loop writes
        // at IRBufferCount + i instead of bumping the count per byte.
        IRBufferCount += length - 2;
        {
            int last = IRBufferCount - 1;
            // Trims a single trailing space; earlier spaces, and any further spaces before it,
            // stay in the text.
            if (IRBuffer[last] == ' ')
                IRBufferCount = last;
        }

        HIDResponseEventArgs evRay;

        // The first gathered byte picks the format, so after a reset the next report starts a new
        // message.
        if (IRBuffer[0] == '$')
        {
            // If we have any data in the pattern buffer, it's a translated pattern.
            int iCount;
            // Characters 10–12 hold a decimal count; if they are not a number the count is taken
            // as 0.
            if (!Int32.TryParse(s.GetString(IRBuffer, 10, 3), out iCount))
                iCount = 0;
            // Waits for (iCount - 1) / 10 * 11 + 24 bytes with integer division: iCount 25 gives
            // 24 / 10 = 2, so 2 * 11 + 24 = 46 bytes, and iCount 0 gives -1 / 10 = 0, so 24 bytes.
            // Until then the method returns with IRBufferCount kept, and the next report appends
            // to the same buffer.
            if (IRBufferCount >= (iCount - 1) / 10 * 11 + 24)
            {
                // Pattern layout: sender serial at 1–6, a three-character type at 7–9, and
                // everything from 13 up to the fill level as the positions text.
                string sType = s.GetString(IRBuffer, 7, 3);
                string senderSerial = s.GetString(IRBuffer, 1, 6);
                string rayPositions = s.GetString(IRBuffer, 13, IRBufferCount - 13);

                evRay = new HIDResponseEventArgs(serialNumber, senderSerial, sType, rayPositions, 0);
                SingleDigitTestData(evRay);
                IRBufferCount = 0;
            }
        }
        else
        {
            // Text without "$" is read as a six-character sender serial and one value character,
            // raised on every call whatever the fill level, after which the buffer is reset.
            string senderSerial = s.GetString(IRBuffer, 0, 6);
            string xVal = s.GetString(IRBuffer, 6, 1);

            evRay = new HIDResponseEventArgs(serialNumber, senderSerial, xVal, null, 1);
            ReceiverResponse(evRay);
            IRBufferCount = 0;
        }
    }

    /// <summary>
    /// Reads the sender serial from bytes 3–8 and one ASCII character from byte 9 and raises both
    /// through ReceiverResponse.
    /// </summary>
    private unsafe void BuildStdPollingMessage(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[6];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        // The serial is already a string, so cBuffer is reused to hold the one-character value.
        cBuffer[0] = report[9];
        string yVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 1);

        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        ReceiverResponse(evRay);
    }

    /// <summary>
    /// Reads the sender serial from bytes 3–8 and 16 payload bytes from bytes 11–26. The first 15
    /// are mapped through caNXTMap and raised through IDDataData. Only for report id 132 is the
    /// sixteenth byte, report[26], also raised as one raw ASCII character through ReceiverResponse,
    /// after the mapped event.
    /// </summary>
    private unsafe void BuildEnhStdPollingMessage(int reportId, byte* report)
    {
        byte[] cBuffer, cShortBuffer;

        cBuffer = new byte[15];
        cShortBuffer = new byte[16];

        int j = 0;
        byte* Buffer6 = report + 3;
        do
        {
            cBuffer[j] = Buffer6[j];
            ++j;
        }
        while (j < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);

        j = 0;
        byte* Buffer = report + 11;
        do
        {
            cShortBuffer[j] = Buffer[j];
            ++j;
        }
        while (j < 16);

        int i = 0;
        do
        {
            cBuffer[i] = cShortBuffer[i];
            ++i;
        }
        while (i < 15);

        // Only 15 of the 16 copied bytes go through the map; index 15 is kept apart for the
        // report-132 case below.
        string yVal = MakeString(cShortBuffer, 0, 15, caNXTMap);

        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        IDDataData(evRay);

        if (reportId == 132)
        {
            // Reuses the first slot of cBuffer to turn the last payload byte into a one-character
            // string.
            cBuffer[0] = cShortBuffer[15];
            yVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 1);
            HIDResponseEventArgs evRay2 = new HIDResponseEventArgs(serialNumber, xVal, yVal);
            ReceiverResponse(evRay2);
        }
    }

    /// <summary>
    /// Copies 32 bytes starting at byte 3 and maps each through caXRMap into UserArea; no sender
    /// serial is split off, so the whole span is treated as text.
    /// </summary>
    private unsafe void BuildUserAreaMessage(byte* report)
    {
        const int xLen = 32;
        var xBuffer = new byte[xLen];
        int j = 0;
        byte* Buffer = report + 3;
        do
        {
            xBuffer[j] = Buffer[j];
            ++j;
        }
        while (j < xLen);

        UserArea = MakeString(xBuffer, 0, xLen, caXRMap);
    }

    /// <summary>
    /// Builds a three-character version from bytes 3 and 4 with ASCII 46, a dot, between them, so
    /// bytes '2' and '5' give "2.5".
    /// </summary>
    private unsafe void BuildVersionMessage(byte* report)
    {
        const int xLen = 3;
        var xBuffer = new byte[xLen];
        xBuffer[0] = report[3];
        xBuffer[1] = 46;
        xBuffer[2] = report[4];
        Version = System.Text.Encoding.ASCII.GetString(xBuffer, 0, xLen);
    }

    /// <summary>
    /// Stores bytes 3–6 unchanged as a four-character ASCII HIDVersion.
    /// </summary>
    private unsafe void BuildHIDVersionMessage(byte* report)
    {
        const int xLen = 4;
        var xBuffer = new byte[xLen];
        xBuffer[0] = report[3];
        xBuffer[1] = report[4];
        xBuffer[2] = report[5];
        xBuffer[3] = report[6];
        HIDVersion = System.Text.Encoding.ASCII.GetString(xBuffer, 0, xBuffer.Length);
    }

    /// <summary>
    /// Reads the sender serial and a 16-byte payload, parses payload characters 2–7 as a six-digit
    /// decimal number and raises NXTTestMessage with the payload, report[9] and that number.
    /// </summary>
    private unsafe void BuildNXTTestMessage(byte* report)
    {
        int iPtr = 0;
        var cBuffer = new byte[16];
        int j = 0;
        byte* Buffer1 = report + 3;
        do
        {
            cBuffer[j] = Buffer1[j];
            ++j;
        }
        while (j < 6);
        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);

        j = 0;
        byte* Buffer2 = report + 11;
        do
        {
            cBuffer[j] = Buffer2[j];
            ++j;
        }
        while (j < 16);

        int iVal = 0;
        do
        {
            // Each step multiplies by 10 and adds the character code minus 48, the ASCII code of
            // '0', so "123456" builds 1, 12, 123 and so on up to 123456.
            iPtr = iPtr * 10 + cBuffer[iVal + 2] - 48;
            ++iVal;
        }
        while (iVal < 6);

        // A character below '0' can make the running value negative; results below 0 or above
        // 999999 fall back to 0 instead of being passed on.
        if (iPtr < 0)
            iPtr = 0;
        else if (iPtr > 999999)
            iPtr = 0;

        NXTTestResponseEventArgs evRay = new NXTTestResponseEventArgs(serialNumber, xVal, cBuffer, report[9], iPtr);
        NXTTestMessage(evRay);
    }

    /// <summary>
    /// Same layout as BuildNXTTestMessage, but the value passed with the payload is the payload's
    /// own first byte, report[11], and the event goes to NXTTestBlock.
    /// </summary>
    private unsafe void BuildNXTTestBlock(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[16];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);
        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);

        i = 0;
        byte* Buffer2 = report + 11;
        do
        {
            cBuffer[i] = Buffer2[i];
            ++i;
        }
        while (i < 16);

        NXTTestResponseEventArgs evRay = new NXTTestResponseEventArgs(serialNumber, xVal, cBuffer, cBuffer[0]);
        NXTTestBlock(evRay);
    }

    /// <summary>
    /// Reassembles a file sent by a sender in 16-byte packets and answers with 36-byte frames on
    /// oMessages. The index is the big-endian 16-bit value of bytes 9 and 10: 0 is the header,
    /// 65535 (both bytes 0xFF) closes the transfer, and any other value is a data packet whose
    /// payload lands at offset (index - 1) * 16, so index 1 fills 0–15 and index 2 fills 16–31.
    /// </summary>
    private unsafe void BuildNXTTestSend(byte* report)
    {
        const bool yes = true;

        int i;
        PacketData mRay = null;
        byte[] cBuffer;
        int iBytes = report[9] * 256 + report[10];
        cBuffer = new byte[16];
        i = 0;
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        // With no transfer in progress, a closing packet from a sender still listed in
        // oLastLargeSend is answered with another success frame and no state is created, so
        // NXTTestSend is not raised a second time.
        if (!oLargePackets.ContainsKey(xVal))
        {
            if (iBytes == 65535 && oLastLargeSend.ContainsKey(xVal) == yes)
            {
                // Frame layout shared by every reply here: byte 0 is 0x2, byte 1 'T', bytes 2–7
                // the sender serial, byte 8 'v', byte 9 the result (0x1 on the accepted path, 0x0
                // otherwise), bytes 10–34 spaces unless overwritten, and byte 35 0x3.
                var message = new byte[36];
                message[0] = 0x2;
                message[1] = (byte)'T';
                int j = 0;
                do
                {
                    message[j + 2] = (byte)xVal[j];
                    ++j;
                }
                while (j < 6);
                message[8] = (byte)'v';
                message[9] = 0x1;
                j = 0;
                do
                {
                    message[j + 10] = 32;
                    ++j;
                }
                while (j < 25);

                message[35] = 0x3;
                oMessages.Enqueue(message);
                return;
            }

            // A new entry starts with PacketCount -1, so data packets arriving before a header are
            // ignored until an index-0 packet sets the count to 0.
            mRay = new PacketData();
            mRay.Buffer = new byte[2048];
            mRay.Length = 0;
            mRay.FinalLength = 0;
            mRay.PacketCount = -1;
            oLargePackets.Add(xVal, mRay);
        }
        else
        {
            oLargePackets.TryGetValue(xVal, out mRay);
        }

        // Any packet that gets this far clears the sender's finished marker, so a closing packet
        // only counts as a repeat if no other packet from that sender came in between.
        if (oLastLargeSend.ContainsKey(xVal) == yes)
        {
            oLastLargeSend.Remove(xVal);
        }

        // Header: payload bytes 0–3 are four hex digits giving FinalLength and bytes 4–9 a
        // six-character code; the old buffer is replaced with one of FinalLength + 16 bytes.
        if (iBytes == 0)
        {
            mRay.Length = 0;
            int j = 0;
            byte* Buffer2 = report + 11;
            do
            {
                cBuffer[j] = Buffer2[j];
                ++j;
            }
            while (j < 12);

            mRay.PacketCount = 0;
            i = 0;
            do
            {
                byte cTemp = cBuffer[i];
                // Digits 48–57 become 0–9 and 'A'–'F' (65–70) become 10–15 by subtracting '7'
                // (55); lowercase letters count as 0.
                if (cTemp > 47 && cTemp < 59)
                    cBuffer[i] = (byte)(cTemp - '0');
                else if (cTemp > 64 && cTemp < 71)
                    cBuffer[i] = (byte)(cTemp - '7');
                else
                    cBuffer[i] = 0;
                ++i;
            }
            while (i < 4);

            // Combines the digits most significant first: "01A0" gives ((0 * 16 + 1) * 16 + 10) *
            // 16 + 0 = 416, so the buffer becomes 432 bytes.
            mRay.FinalLength = ((cBuffer[0] * 16 + cBuffer[1]) * 16 + cBuffer[2]) * 16 + cBuffer[3];
            // Only the first four slots were converted, so slots 4–9 still hold the code's
            // original ASCII characters.
            mRay.Code = System.Text.Encoding.ASCII.GetString(cBuffer, 4, 6);
            mRay.Buffer = new byte[mRay.FinalLength + 16];
        }
        else if (iBytes == 65535)
        {
            int iCRC = 0;
            // A transfer that ends short of FinalLength is marked broken so it takes the failure
            // path below.
            if (mRay.Length < mRay.FinalLength)
            {
                mRay.PacketCount = -1;
            }

            int j = 0;
            byte* Buffer3 = report + 11;
            do
            {
                cBuffer[j] = Buffer3[j];
                ++j;
            }
            while (j < 12);

            // The checksum is the sum of the first FinalLength buffer bytes modulo 256, so bytes
            // 200, 100 and 10 give 310 % 256 = 54; it stays 0 when the transfer is already broken.
            if (mRay.PacketCount != -1)
            {
                i = 0;
                int iVal = mRay.FinalLength;
                if (0 < iVal)
                {
                    var cVal = mRay.Buffer;
                    do
                    {
                        iCRC += cVal[i];
                        ++i;
                    }
                    while (i < iVal);
                }

                iCRC %= 256;
            }

            // Acceptance needs the checksum to equal payload byte 3 (report[14]), an unbroken
            // sequence and _FailCRC false; the assembled buffer is then raised with its
            // FinalLength and a 0x1 frame is queued.
            if (iCRC == cBuffer[3] && mRay.PacketCount != -1 && !_FailCRC)
            {
                NXTTestResponseEventArgs evRay = new NXTTestResponseEventArgs(serialNumber, xVal, mRay.Buffer, 1, mRay.FinalLength);
                NXTTestSend(evRay);
                byte[] cBuffer2 = new byte[36];
                cBuffer2[0] = (byte)2;
                cBuffer2[1] = (byte)'T';
                j = 0;
                do
                {
                    cBuffer2[j + 2] = (byte)xVal[j];
                    ++j;
                }
                while (j < 6);
                cBuffer2[8] = (byte)'v';
                cBuffer2[9] = 0x1;
                int k = 0;
                do
                {
                    cBuffer2[k + 10] = (byte)' ';
                    ++k;
                }
                while (k < 25);

                cBuffer2[35] = (byte)3;
                oMessages.Enqueue(cBuffer2);

                // keep track of when file was done to catch second sends from MF page
                if (!oLastLargeSend.ContainsKey(xVal))
                {
                    var now = DateTime.Now;
                    oLastLargeSend.Add(xVal, now);
                }
            }
            else
            {
                var cBuffer3 = new byte[36];
                cBuffer3[0] = 2;
                cBuffer3[1] = (byte)'T';
                int count = 0;
                do
                {
                    cBuffer3[count + 2] = (byte)xVal[count];
                    ++count;
                }
                while (count < 6);

                cBuffer3[8] = (byte)'v';
                cBuffer3[9] = 0x0;
                count = 0;
                do
                {
                    cBuffer3[count + 10] = 32;
                    ++count;
                }
                while (count < 25);

                // The failure frame carries the computed checksum in byte 10 unless it is 6 or
                // less, when 255 is sent instead. Bytes 11 and 12 carry the last accepted index
                // with 128 added to the high byte: PacketCount 300 gives 129 and 44, and a broken
                // transfer (-1) gives 128 and, in an unchecked context, 255.
                if (iCRC > 6)
                    cBuffer3[10] = (byte)iCRC;
                else
                    cBuffer3[10] = 255;
                cBuffer3[11] = (byte)(mRay.PacketCount / 256 + 128);
                cBuffer3[12] = (byte)(mRay.PacketCount % 256);
                cBuffer3[35] = 3;
                oMessages.Enqueue(cBuffer3);
            }

            // Every closing packet ends the transfer, so a retry has to start again with a header.
            oLargePackets.Remove(xVal);
        }
        else if (mRay.Length <= mRay.FinalLength)
        {
            // A data packet is stored only when its index is exactly one past the last accepted
            // one; an index that skips ahead marks the transfer broken, and one at or below the
            // last accepted index is ignored as a repeat.
            int j = mRay.PacketCount;
            if (j > -1)
            {
                if (j == iBytes - 1)
                {
                    int iVal = iBytes * 16 - 16;
                    // Keeps the 16-byte write inside the buffer allocated by the header; if it
                    // would not fit, the transfer is marked broken and the packet dropped.
                    if (iVal + 16 > mRay.Buffer.Length)
                    {
                        mRay.PacketCount = -1;
                        return;
                    }

                    mRay.PacketCount = iBytes;
                    i = 0;
                    byte* Buffer4 = report + 11;
                    do
                    {
                        cBuffer[i] = Buffer4[i];
                        ++i;
                    }
                    while (i < 16);

                    int k = 0;
                    do
                    {
                        mRay.Buffer[iVal + k] = cBuffer[k];
                        ++k;
                    }
                    while (k < 16);

                    mRay.Length = mRay.Length + 16;
                }
                else if (j < iBytes)
                {
                    mRay.PacketCount = -1;
                }
            }
        }
    }

    /// <summary>
    /// Handles replies that arrive in one report or across several. The index is report[9] * 100 +
    /// report[10], so a closing packet with both bytes 255 gives 25755. When report[9] is non-zero
    /// and report[10] is not 255 the report is raised at once through NXTTestResponse with its 16
    /// payload bytes and both index bytes; otherwise it joins a transfer reassembled in
    /// oLargePackets.
    /// </summary>
    private unsafe void BuildNXTTestResponse(byte* report)
    {
        int i;
        PacketData mRay = null;
        byte[] cBuffer;
        int iBytes = report[9] * 100 + report[10];
        cBuffer = new byte[16];
        i = 0;
        do
        {
            cBuffer[i] = report[3 + i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        if (report[9] != 0 && report[10] != 255)
        {
            i = 0;
            byte* Buffer2 = report + 11;
            do
            {
                cBuffer[i] = Buffer2[i];
                ++i;
            }
            while (i < 16);

            NXTTestResponseEventArgs evRay = new NXTTestResponseEventArgs(serialNumber, xVal, cBuffer, report[9], report[10]);
            NXTTestResponse(evRay);
        }
        else
        {
            if (!oLargePackets.ContainsKey(xVal))
            {
                mRay = new PacketData();
                mRay.Buffer = new byte[2048];
                mRay.Length = 0;
                mRay.FinalLength = 0;
                mRay.Location = 0;
                mRay.PacketCount = -1;
                oLargePackets.Add(xVal, mRay);
            }
            else
            {
                oLargePackets.TryGetValue(xVal, out mRay);
            }

            if (iBytes == 0)
            {
                mRay.Length = 0;
                // Copies report bytes 9–18 into cBuffer slots 6–15, so slots 8–11 hold
                // report[11]–[14] and slot 12 holds report[15].
                i = 6;
                do
                {
                    cBuffer[i] = report[3 + i];
                    ++i;
                }
                while (i < 16);

                mRay.PacketCount = 0;
                // FinalLength is four decimal ASCII digits, so "0256" gives 256 and a 272-byte
                // buffer, and unparsable text gives 0. The next byte is kept as Location and
                // handed back with the finished data.
                if (!Int32.TryParse(System.Text.Encoding.ASCII.GetString(cBuffer, 8, 4), out mRay.FinalLength))
                    mRay.FinalLength = 0;
                mRay.Location = cBuffer[12];
                mRay.Buffer = new byte[mRay.FinalLength + 16];
            }
            else
            {
                // The closing packet checks no checksum here: a complete, unbroken transfer is
                // raised with the value 246 and Location and its entry removed, while a broken one
                // stays in oLargePackets until a new header resets it.
                if (iBytes == 25755)
                {
                    if (mRay.Length < mRay.FinalLength)
                    {
                        mRay.PacketCount = -1;
                    }
                    if (mRay.PacketCount != -1)
                    {
                        i = 0;
                        do
                        {
                            cBuffer[i] = report[i];
                            ++i;
                        }
                        while (i < 16);

                        string mVal = System.Text.Encoding.ASCII.GetString(mRay.Buffer, 0, mRay.FinalLength);
                        NXTTestResponseEventArgs evRay = new NXTTestResponseEventArgs(serialNumber, xVal, mRay.Buffer, 246, mRay.Location);
                        NXTTestResponse(evRay);
                        oLargePackets.Remove(xVal);
                    }
                }
                else
                {
                    // Same consecutive-index rule and buffer bound as the data packets in
                    // BuildNXTTestSend.
                    if (mRay.Length <= mRay.FinalLength)
                    {
                        int j = mRay.PacketCount;
                        if (j > -1)
                        {
                            if (j == iBytes - 1)
                            {
                                int offset = iBytes * 16 - 16;
                                if (offset + 16 > mRay.Buffer.Length)
                                {
                                    mRay.PacketCount = -1;
                                    return;
                                }

                                mRay.PacketCount = iBytes;
                                i = 0;
                                byte* Buffer4 = report + 11;
                                do
                                {
                                    cBuffer[i] = Buffer4[i];
                                    ++i;
                                }
                                while (i < 16);

                                int k = 0;
                                do
                                {
                                    mRay.Buffer[offset + k] = cBuffer[k];
                                    ++k;
                                }
                                while (k < 16);

                                mRay.Length = mRay.Length + 16;
                            }
                            else if (j < iBytes)
                            {
                                mRay.PacketCount = -1;
                            }
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Stores bytes 3–5 as a three-character ASCII Channel.
    /// </summary>
    private unsafe void BuildChannelMessage(byte* report)
    {
        const int xLen = 3;
        var xBuffer = new byte[xLen];
        xBuffer[0] = report[3];
        xBuffer[1] = report[4];
        xBuffer[2] = report[5];
        Channel = System.Text.Encoding.ASCII.GetString(xBuffer, 0, xLen);
    }

    /// <summary>
    /// Reads the sender serial and a 16-byte payload, maps the payload through caXRMap and raises
    /// AlphaDataData; BuildAlphaDataNXTMsg below differs only in using caNXTMap.
    /// </summary>
    private unsafe void BuildAlphaDataMsg(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[16];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        i = 0;
        byte* Buffer2 = report + 11;
        do
        {
            cBuffer[i] = Buffer2[i];
            ++i;
        }
        while (i < 16);

        string yVal = MakeString(cBuffer, 0, 16, caXRMap);
        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        AlphaDataData(evRay);
    }

    private unsafe void BuildAlphaDataNXTMsg(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[16];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        i = 0;
        byte* Buffer2 = report + 11;
        do
        {
            cBuffer[i] = Buffer2[i];
            ++i;
        }
        while (i < 16);

        string yVal = MakeString(cBuffer, 0, 16, caNXTMap);
        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        AlphaDataData(evRay);
    }

    /// <summary>
    /// Raises PresentationData with the sender serial and one character taken from report[26].
    /// </summary>
    private unsafe void BuildPresenterMsg(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[16];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        byte cTemp = report[26];
        // Values below 32 are shifted up by '0' (48) so they become printable, so 3 becomes '3'
        // and 10 becomes ':'; anything from 32 up is used unchanged.
        if (cTemp < 32)
            cBuffer[0] = (byte)(cTemp + '0');
        else
            cBuffer[0] = (byte)cTemp;
        string yVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 1);
        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        PresentationData(evRay);
    }

    /// <summary>
    /// Same serial-and-payload layout, but the 16 payload bytes are decoded as plain ASCII with no
    /// map before MultiDigitData.
    /// </summary>
    private unsafe void BuildMultiDigitMsg(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[16];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        i = 0;
        byte* Buffer2 = report + 11;
        do
        {
            cBuffer[i] = Buffer2[i];
            ++i;
        }
        while (i < 16);

        string yVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, cBuffer.Length);
        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        MultiDigitData(evRay);
    }

    /// <summary>
    /// Same layout and caXRMap mapping as BuildAlphaDataMsg, raised through QuestionDataData
    /// instead.
    /// </summary>
    private unsafe void BuildQuestionDataMsg(byte* report)
    {
        int i = 0;
        var cBuffer = new byte[16];
        byte* Buffer = report + 3;
        do
        {
            cBuffer[i] = Buffer[i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        i = 0;
        byte* Buffer2 = report + 11;
        do
        {
            cBuffer[i] = Buffer2[i];
            ++i;
        }
        while (i < 16);

        string yVal = MakeString(cBuffer, 0, 16, caXRMap);
        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, yVal);
        QuestionDataData(evRay);
    }

    /// <summary>
    /// Collects the packets of a user data transfer and raises the user data event once complete
    /// </summary>
    private unsafe void BuildUserDataMsg2(byte* report, int reportId, int reportLength)
    {
        int i;
        PacketData mRay = null;
        int iCRC;

        // The index is report[9] * 100 + report[10]: 0 is the header, 25755 (both bytes 255) the
        // closing packet, and any other value a data packet.
        int iBytes = report[9] * 100 + report[10];
        var cBuffer = new byte[16];
        i = 0;
        do
        {
            cBuffer[i] = report[3 + i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);

        if (!oLargePackets.ContainsKey(xVal))
        {
            mRay = new PacketData();
            mRay.Buffer = new byte[2048];
            mRay.Length = 0;
            mRay.FinalLength = 0;

            oLargePackets.Add(xVal, mRay);
        }
        else
        {
            oLargePackets.TryGetValue(xVal, out mRay);
        }

        // The header takes FinalLength from four decimal digits at report[11]–[14], as in
        // BuildNXTTestResponse, and resets Length and PacketCount for a fresh transfer.
        if (iBytes == 0)
        {
            mRay.Length = 0;
            i = 6;
            do
            {
                cBuffer[i] = report[3 + i];
                ++i;
            }
            while (i < 16);

            mRay.PacketCount = 0;
            if (!Int32.TryParse(System.Text.Encoding.ASCII.GetString(cBuffer, 8, 4), out mRay.FinalLength))
                mRay.FinalLength = 0;
            mRay.Buffer = new byte[mRay.FinalLength + 16];
        }
        else
        {
            switch (iBytes)
            {
                case 25755:
                {
                    iCRC = 0;
                    if (mRay.Length < mRay.FinalLength)
                    {
                        mRay.PacketCount = -1;
                    }

                    // This checksum sums the first Length bytes, which can run up to 15 bytes past
                    // FinalLength because whole 16-byte packets are stored, and is compared with
                    // report[14].
                    if (mRay.PacketCount != -1)
                    {
                        i = 0;
                        int d = mRay.Length;
                        if (0 < d)
                        {
                            var cVal = mRay.Buffer;
                            do
                            {
                                iCRC += cVal[i];
                                ++i;
                            }
                            while (i < d);
                        }

                        iCRC %= 256;
                    }

                    if (iCRC == report[14] && mRay.PacketCount != -1 && !_FailCRC)
                    {
                        int iToken = 0;
                        int iTokenStart = 0;
                        string sType = "";
                        string uData1 = sType;
                        string uData2 = sType;
                        i = 0;
                        // Splits the first FinalLength bytes on tab (byte 9): text before the
                        // first tab becomes uData1, text between the first and second tab uData2,
                        // and whatever follows the last tab uData3, each mapped through caXRMap.
                        // "A\tB\tC" gives the event text "A\tB\tC"; with no tab at all the event
                        // text is two tabs followed by the whole text.
                        if (0 < mRay.FinalLength)
                        {
                            do
                            {
                                var Buf = mRay.Buffer;
                                if (Buf[i] == 9)
                                {
                                    if (iToken == 0)
                                    {
                                        uData1 = MakeString(Buf, iTokenStart, i - iTokenStart, caXRMap);
                                    }
                                    else if (iToken == 1)
                                    {
                                        uData2 = MakeString(Buf, iTokenStart, i - iTokenStart, caXRMap);
                                    }
                                    else if (iToken == 2)
                                    {
                                        MakeString(Buf, iTokenStart, i - iTokenStart, caXRMap);
                                    }

                                    iTokenStart = i + 1;
                                    ++iToken;
                                }

                                ++i;
                            }
                            while (i < mRay.FinalLength);
                        }

                        // After the loop i equals FinalLength, or 0 when FinalLength is 0, so the
                        // last field runs from just after the last tab to the end and may be
                        // empty.
                        var uData3 = MakeString(mRay.Buffer, iTokenStart, i - iTokenStart, caXRMap);

                        string cTab = "\t";
                        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, (uData1 + cTab) + uData2 + cTab + uData3);
                        UserDataData(evRay);
                    }

                    // The entry is removed whether or not the checksum matched.
                    oLargePackets.Remove(xVal);
                    break;
                }

                default:
                {
                    // Here the payload is appended at Length before the index is looked at, and
                    // the index then either advances PacketCount or, when it skips ahead, marks
                    // the transfer broken. Storing stops once Length reaches FinalLength, and any
                    // later data packet marks the transfer broken; the FinalLength + 16 buffer
                    // fits the last 16-byte write that starts below FinalLength.
                    if (mRay.Length < mRay.FinalLength)
                    {
                        i = 0;
                        do
                        {
                            mRay.Buffer[mRay.Length + i] = report[11 + i];
                            ++i;
                        }
                        while (i < 16);

                        // iCRC is reused here to hold the last accepted index.
                        iCRC = mRay.PacketCount;
                        if (iCRC > -1)
                        {
                            int dValid = report[9] * 100 + report[10];
                            if (iCRC == dValid - 1)
                            {
                                mRay.PacketCount = dValid;
                            }
                            else if (iCRC < iBytes)
                            {
                                mRay.PacketCount = -1;
                            }
                        }

                        mRay.Length = mRay.Length + 16;
                    }
                    else
                    {
                        mRay.PacketCount = -1;
                    }

                    break;
                }
            }
        }
    }

    /// <summary>
    /// Reassembles a multi-packet transfer per sender and raises it through SingleDigitTestData
    /// together with the code from the header. The header reads FinalLength from report[11]–[14] as
    /// decimal digits and an eight-character code from report[15]–[22].
    /// </summary>
    private unsafe void BuildSingleDataMsg(byte* report, int reportId, int reportLength)
    {
        PacketData mRay = null;
        int i, iCRC;
        int iBytes = report[9] * 100 + report[10];
        var cBuffer = new byte[24];
        i = 0;
        do
        {
            cBuffer[i] = report[3 + i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        if (!oLargePackets.ContainsKey(xVal))
        {
            mRay = new PacketData();
            mRay.Buffer = new byte[2048];
            mRay.Length = 0;
            mRay.FinalLength = 0;
            oLargePackets.Add(xVal, mRay);
        }
        else
        {
            oLargePackets.TryGetValue(xVal, out mRay);
        }

        if (iBytes == 0)
        {
            mRay.Length = 0;
            i = 6;
            do
            {
                cBuffer[i] = report[3 + i];
                ++i;
            }
            while (i < 20);

            mRay.PacketCount = 0;
            if (!Int32.TryParse(System.Text.Encoding.ASCII.GetString(cBuffer, 8, 4), out mRay.FinalLength))
                mRay.FinalLength = 0;

            mRay.Code = System.Text.Encoding.ASCII.GetString(cBuffer, 12, 8);
            mRay.Buffer = new byte[mRay.FinalLength + 16];
        }
        else
        {
            int dValid;
            switch (iBytes)
            {
                case 25755:
                {
                    // The closing packet does not require Length to have reached FinalLength; it
                    // needs only an unbroken sequence and a checksum over the first Length bytes
                    // that equals report[14].
                    iCRC = 0;
                    int iVal = mRay.PacketCount;
                    if (iVal != -1)
                    {
                        i = 0;
                        int iVal2 = mRay.Length;
                        if (0 < iVal2)
                        {
                            var cVal = mRay.Buffer;
                            do
                            {
                                iCRC += cVal[i];
                                ++i;
                            }
                            while (i < iVal2);
                        }

                        iCRC %= 256;
                    }

                    if (iCRC == report[14] && iVal != -1 && !_FailCRC)
                    {
                        // Only the first FinalLength bytes are mapped, so padding in the last
                        // 16-byte packet is left out of the text although it counted toward the
                        // checksum.
                        string eVal = MakeString(mRay.Buffer, 0, mRay.FinalLength, caXRMap);

                        HIDResponseEventArgs evRay = new HIDResponseEventArgs(serialNumber, xVal, eVal, mRay.Code, 0);
                        SingleDigitTestData(evRay);
                    }

                    oLargePackets.Remove(xVal);
                    break;
                }

                default:
                {
                    // A packet is stored only if it follows the last accepted index and the buffer
                    // is not yet full. A full buffer, a skipped index or an earlier index marks
                    // the transfer broken, while a repeat of the last index is ignored.
                    dValid = report[9] * 100 + report[10];
                    int iVal = mRay.PacketCount;
                    if (iVal > -1)
                    {
                        if (iVal == (dValid - 1))
                        {
                            if (mRay.Length < mRay.FinalLength)
                            {
                                mRay.PacketCount = dValid;
                                i = 0;
                                byte* Buffer2 = report + 11;
                                do
                                {
                                    mRay.Buffer[mRay.Length + i] = Buffer2[i];
                                    ++i;
                                }
                                while (i < 16);

                                mRay.Length = mRay.Length + 16;
                            }
                            else
                            {
                                mRay.PacketCount = -1;
                            }
                        }
                        else if (iVal != dValid)
                        {
                            mRay.PacketCount = -1;
                        }
                    }

                    break;
                }
            }
        }
    }

    /// <summary>
    /// Reassembles a multi-packet transfer with the same header as BuildSingleDataMsg, but
    /// completes only when Length has reached FinalLength. It checks the sum of the first
    /// FinalLength bytes against report[14], maps the text through caNXTMap and picks the event by
    /// reportId: 109 goes to MultiDigitTestData, 128 to QuestionDataData and 134 to AlphaDataData.
    /// Any other report id completes the transfer without raising anything.
    /// </summary>
    private unsafe void BuildLargePacketMsg(int reportId, byte* report, int reportLength, int packetMode)
    {
        int i;
        PacketData mRay = null;
        byte[] cBuffer;
        int iBytes = report[9] * 100 + report[10];
        cBuffer = new byte[24];
        i = 0;
        do
        {
            cBuffer[i] = report[3 + i];
            ++i;
        }
        while (i < 6);

        string xVal = System.Text.Encoding.ASCII.GetString(cBuffer, 0, 6);
        if (!oLargePackets.ContainsKey(xVal))
        {
            mRay = new PacketData();
            mRay.Buffer = new byte[2048];
            mRay.Length = 0;
            mRay.FinalLength = 0;
            oLargePackets.Add(xVal, mRay);
        }
        else
        {
            oLargePackets.TryGetValue(xVal, out mRay);
        }

        if (iBytes == 0)
        {
            mRay.Length = 0;
            i = 6;
            do
            {
                cBuffer[i] = report[3 + i];
                ++i;
            }
            while (i < 20);

            mRay.PacketCount = 0;
            if (!Int32.TryParse(System.Text.Encoding.ASCII.GetString(cBuffer, 8, 4), out mRay.FinalLength))
                mRay.FinalLength = 0;
            mRay.Code = System.Text.Encoding.ASCII.GetString(cBuffer, 12, 8);
            mRay.Buffer = new byte[mRay.FinalLength + 16];
        }
        else
        {
            int iVal;
            HIDResponseEventArgs evRay;
            int j;
            switch (iBytes)
            {
                case 25755:
                {
                    int iCRC = 0;
                    if (mRay.Length < mRay.FinalLength)
                    {
                        mRay.PacketCount = -1;
                    }

                    if (mRay.PacketCount != -1)
                    {
                        i = 0;
                        int vVal = mRay.FinalLength;
                        if (0 < vVal)
                        {
                            var cVal = mRay.Buffer;
                            do
                            {
                                iCRC += cVal[i];
                                ++i;
                            }
                            while (i < vVal);
                        }

                        iCRC %= 256;
                    }

                    i = 0;
                    do
                    {
                        cBuffer[i] = report[i];
                        ++i;
                    }
                    while (i < 24);

                    // The text is built before the checksum test, so it is produced even for a
                    // transfer that is then dropped.
                    string xValue = MakeString(mRay.Buffer, 0, mRay.FinalLength, caNXTMap);
                    if (iCRC == report[14] && mRay.PacketCount != -1 && !_FailCRC)
                    {
                        evRay = new HIDResponseEventArgs(serialNumber, xVal, xValue, mRay.Code, 0);
                        switch (reportId)
                        {
                            case 109:
                            {
                                MultiDigitTestData(evRay);
                                break;
                            }

                            case 128:
                            {
                                QuestionDataData(evRay);
                                break;
                            }

                            case 134:
                            {
                                AlphaDataData(evRay);
                                break;
                            }
                        }
                    }

                    oLargePackets.Remove(xVal);
                    break;
                }

                default:
                {
                    // Data packets are placed at offset (index - 1) * 16 as in BuildNXTTestSend;
                    // here a failed bound check leaves the switch with break instead of returning.
                    iVal = mRay.PacketCount;
                    if (iVal > -1)
                    {
                        if (iVal == (iBytes - 1))
                        {
                            j = iBytes * 16 - 16;
                            if (j + 16 > mRay.Buffer.Length)
                            {
                                mRay.PacketCount = -1;
                                break;
                            }

                            mRay.PacketCount = iBytes;
                            i = 0;
                            byte* Buffer2 = report + 11;
                            do
                            {
                                mRay.Buffer[j + i] = Buffer2[i];
                                ++i;
                            }
                            while (i < 16);

                            mRay.Length = mRay.Length + 16;
                        }
                        else if (iVal < iBytes)
                        {
                            mRay.PacketCount = -1;
                        }
                    }

                    break;
                }
            }
        }
    }

    /// <summary>
    /// Copies Length bytes starting two bytes past Buffer into a new array. Length 0 gives an empty
    /// array, and a negative Length makes the array allocation throw OverflowException.
    /// </summary>
    private unsafe byte[] GetNetBytes(byte* Buffer, int Length)
    {
        int i;
        var cBuffer = new byte[Length];
        i = 0;
        if (0 < Length)
        {
            byte* cVal = Buffer + 2;
            do
            {
                cBuffer[i] = cVal[i];
                ++i;
            }
            while (i < Length);
        }

        return cBuffer;
    }

    /// <summary>
    /// Returns a fresh array of Length bytes read from Buffer + 2 onward; an empty array for Length
    /// 0, and the same throw as GetNetBytes for a negative Length.
    /// </summary>
    private unsafe byte[] CopyPayloadBytes(byte* Buffer, int Length)
    {
        int i;
        var cBuffer = new byte[Length];
        i = 0;
        if (0 < Length)
        {
            byte* cVal = Buffer + 2;
            do
            {
                cBuffer[i] = cVal[i];
                ++i;
            }
            while (i < Length);
        }

        return cBuffer;
    }
    /// <summary>
    /// Takes a series of ASCII data, and maps it onto a Map char array
    /// </summary>
    /// <param name="Data">
    /// The data to map.
    /// </param>
    /// <param name="Map">
    /// The map to take the data from.
    /// </param>
    private string MakeString(byte[] Data, int iStart, int iCount, char[] Map)
    {
        // With an empty Map each byte becomes the char with the same code, so {65, 66} gives "AB".
        // Otherwise the byte value indexes Map, which needs an entry for every byte value that
        // occurs or the lookup throws IndexOutOfRangeException. An iCount of 0 returns an empty
        // string.
        int i;
        var cBuffer = new char[iCount];
        if (Map.Length == 0)
        {
            i = 0;
            if (0 < iCount)
            {
                do
                {
                    cBuffer[i] = (char)Data[i + iStart];
                    ++i;
                }
                while (i < iCount);
            }
        }
        else
        {
            i = 0;
            if (0 < iCount)
            {
                do
                {
                    cBuffer[i] = Map[Data[i + iStart]];
                    ++i;
                }
                while (i < iCount);
            }
        }

        return new string(cBuffer);
    }

    #endregion "Packet handlers"
}
