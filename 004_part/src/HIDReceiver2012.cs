/*
 * Decodes raw HID report packets into receiver events and properties, and configures the
 * receiver's polling modes. Single-report messages have an ID at offset 3 and data from offset 11.
 * Multi-report transfers are reassembled per 6-character ID in oLargePackets: a header packet sets
 * the expected length, numbered data packets fill the buffer in order, and an end marker checks
 * the result and raises the event. A sequence break sets PacketCount to -1, which makes the end
 * marker drop the transfer. Decoded text goes through MakeString with a character map or through
 * ASCII.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;

public partial class HIDReceiver2012 : IHIDReceiver, System.IDisposable
{
	/// <summary>
	/// In-progress reassemblies keyed by the 6-character sender ID, shared by every Build*Msg
	/// handler that takes multi-packet data, so one ID can have only one transfer open at a time.
	/// </summary>
	private SortedList<string, PacketData> oLargePackets;
	/// <summary>
	/// IDs whose NXTTestSend transfer was delivered and acknowledged. A repeated end marker for
	/// such an ID is re-acknowledged without raising the event again; any later packet for the ID
	/// removes the entry.
	/// </summary>
	private SortedList<string, DateTime> oLastLargeSend;
	private int productId;
	private bool MessageProcessed;
	private bool bIsPolling;
	private bool _Connected;
	private bool updatingFirmware;
	private unsafe sbyte* Path;
	private bool FirmwareResponse;
	private bool PasskeySent;
	private bool _InMultiAnswerMode;
	/// <summary>
	/// Fill level of IRBuffer across calls; -1 makes BuildLegacyPollingMessage allocate a fresh
	/// 512-byte buffer before use.
	/// </summary>
	private int IRBufferCount;
	private byte[] IRBuffer;
	/// <summary>
	/// Holds at least the 65 bytes that ReadResponse copies out.
	/// </summary>
	private byte[] CommandResponse;
	private Thread MainThread;
	private Thread WriteThread;
	private Thread UpdateThread;
	private Thread OTAThread;
	private double RIVersion;
	/// <summary>
	/// Queue of byte arrays; AddMessage and the ack/nak frames built in BuildNXTTestSend both
	/// enqueue here.
	/// </summary>
	private Queue oMessages;
	private uint Noise1;
	private bool CommandSuccessful;
	private bool IsConnected;
	private bool OTAUpdating;
	private bool OTARunning;
	private int FileIndex;
	/// <summary>
	/// LineIndex, FileImageIndex and FileData are parallel lists: AddOTAUpdateImage appends to all
	/// three together, so entry i of each describes the same image.
	/// </summary>
	private List<int> LineIndex;
	private List<int> FileImageIndex;
	private List<byte[]> FileData;

	[return: MarshalAs(UnmanagedType.U1)]
	public override bool Unlock()
	{
		// Gives any earlier exchange up to 200 ms to finish before the flag is set again for the
		// passkey, so the new request does not overlap an acknowledgement still pending.
		WaitForAck(200);
		WaitingForAck = true;
		return SendEncryptionPasskey();
	}

	[return: MarshalAs(UnmanagedType.U1)]
	public override bool StartPolling()
	{
		bool flag = true;
		bool result;
		// Legacy receivers only record that polling is on; no mode commands are sent.
		if (Legacy == flag)
		{
			bIsPolling = true;
			result = true;
		}
		else
		{
			// Polling is stopped and command mode entered first, so the SetPollingMode calls below
			// are made in command mode; EnterDataMode at the end decides the result.
			EndPolling();
			EnterCommandMode();
			// A nonzero AdvReceiveMode is sent directly as the mode code and replaces the per-bit
			// selection below. The ZeroBased and AllowDuplicates options are sent only in this
			// branch.
			if (AdvReceiveMode > 0)
			{
				SetPollingMode((byte)AdvReceiveMode, true);
				if (AdvReceiveMode == 97)
				{
					SetPollingMode(148, true);
				}
				SetPollingMode(145, ZeroBased);
				SetPollingMode(146, AllowDuplicates);
			}
			else
			{
				// Each ReceiveMode bit maps to one mode code: 1→107, 4→97, 128→109, 8→109 (and
				// multi-answer mode on). The bits after this block apply in both branches.
				if ((ReceiveMode & 1) != 0)
				{
					SetPollingMode(107, true);
				}
				if ((ReceiveMode & 4) != 0)
				{
					SetPollingMode(97, true);
					if (AdvReceiveMode == 97)
					{
						SetPollingMode(148, true);
					}
				}
				if ((ReceiveMode & 128) != 0)
				{
					SetPollingMode(109, true);
				}
				if ((ReceiveMode & 8) != 0)
				{
					SetPollingMode(109, true);
					_InMultiAnswerMode = true;
				}
				else
				{
					_InMultiAnswerMode = false;
				}
			}
			if ((ReceiveMode & 256) != 0)
			{
				SetPollingMode(116, true);
			}
			if ((ReceiveMode & 32) != 0)
			{
				SetPollingMode(112, true);
			}
			if ((ReceiveMode & 2) != 0)
			{
				SetPollingMode(101, true);
			}
			// Bit 16 drives both code 113 and code 128, and each is sent as false when the bit is
			// clear, so clearing the bit switches both off explicitly.
			if ((ReceiveMode & 16) != 0)
			{
				SetPollingMode(113, true);
			}
			else
			{
				SetPollingMode(113, false);
			}
			if ((ReceiveMode & 16) != 0)
			{
				SetPollingMode(128, true);
			}
			else
			{
				SetPollingMode(128, false);
			}
			result = EnterDataMode();
		}
		return result;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	public override unsafe bool ReadResponse(byte* response)
	{
		// Copies exactly 65 bytes, so the caller's buffer must hold at least 65.
		for (int i = 0; i < 65; i++)
		{
			response[i] = CommandResponse[i];
		}
		return FirmwareResponse;
	}

	public override void WaitForAck(int Timeout)
	{
		DateTime deadline = DateTime.Now.AddMilliseconds(Timeout);
		DateTime now = DateTime.Now;
		// A Timeout of zero or less returns at once without looking at the flag.
		if (deadline > now)
		{
			// Polls _WaitingForAck every millisecond and returns when it clears or the deadline
			// passes, whichever comes first; a timeout is not reported to the caller.
			while (_WaitingForAck)
			{
				Thread.Sleep(1);
				now = DateTime.Now;
				if (deadline <= now)
				{
					break;
				}
			}
		}
	}

	public override void AddMessage(byte[] message)
	{
		oMessages.Enqueue(message);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	public override bool AddOTAUpdateImage(int Index, byte[] Data)
	{
		FileData.Add(Data);
		FileImageIndex.Add(Index);
		// Each image starts with a byte position of 0 in LineIndex.
		LineIndex.Add(0);
		return true;
	}

	public override int ImageIndex
	{
		get
		{
			return FileIndex;
		}
	}

	[IndexerName("ByteIndex")]
	public override int this[int Index]
	{
		get
		{
			int result;
			// An Index at or beyond the number of added images yields 0 instead of throwing.
			if (LineIndex.Count > Index)
			{
				result = LineIndex[Index];
			}
			else
			{
				result = 0;
			}
			return result;
		}
	}

	private unsafe void BuildLegacyPollingMessage(byte* packet, int length)
	{
		int count = 0;
		// Fragments accumulate in IRBuffer across calls until a full message is present;
		// IRBufferCount carries the position from one call to the next.
		if (IRBufferCount == -1)
		{
			IRBuffer = new byte[512];
			IRBufferCount = 0;
		}
		// Only length - 2 bytes of each packet are payload. A packet shorter than 2 bytes discards
		// whatever was buffered.
		if (length < 2)
		{
			IRBufferCount = 0;
			return;
		}
		// Grows by the whole packet length, which is always enough for the length - 2 payload
		// bytes being added.
		if (IRBufferCount + length - 2 > IRBuffer.Length)
		{
			Array.Resize(ref IRBuffer, IRBuffer.Length + length);
		}
		Encoding encoding = Encoding.ASCII;
		for (int i = 0; i < length - 2; i++)
		{
			IRBuffer[IRBufferCount + i] = packet[i];
			// A byte of 33 anywhere in the payload discards the entire buffered message, including
			// earlier fragments.
			if (IRBuffer[IRBufferCount + i] == 33)
			{
				IRBufferCount = 0;
				return;
			}
		}
		IRBufferCount = length - 2 + IRBufferCount;
		int last = IRBufferCount - 1;
		// One trailing byte of 32 is dropped from the buffered count.
		if (last >= 0 && IRBuffer[last] == 32)
		{
			IRBufferCount = last;
		}
		// Messages starting with byte 36 span several packets. The 3-digit count at offset 10 sets
		// the required length (count - 1) / 10 * 11 + 24. For count 25 that is 24 / 10 = 2, 2 * 11
		// + 24 = 46 bytes; for count 0 or an unparsable count, integer division gives 0 and 24
		// bytes.
		if (IRBuffer[0] == 36)
		{
			if (!int.TryParse(encoding.GetString(IRBuffer, 10, 3), out count) || count < 0)
			{
				count = 0;
			}
			if (IRBufferCount >= (count - 1) / 10 * 11 + 24)
			{
				// Fields are at fixed offsets: question at 7–9, ID at 1–6, and data from 13 to the
				// end of the buffered bytes.
				string question = encoding.GetString(IRBuffer, 7, 3);
				string id = encoding.GetString(IRBuffer, 1, 6);
				string data = encoding.GetString(IRBuffer, 13, IRBufferCount - 13);
				HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, question, data, 0);
				SingleDigitTestData(e);
				IRBufferCount = 0;
			}
		}
		else
		{
			// Any other leading byte is a complete short message: a 6-byte ID followed by one
			// response byte, raised immediately.
			string id = encoding.GetString(IRBuffer, 0, 6);
			string response = encoding.GetString(IRBuffer, 6, 1);
			HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, response, null, 1);
			ReceiverResponse(e);
			IRBufferCount = 0;
		}
	}

	private unsafe void BuildStdPollingMessage(byte* packet)
	{
		Encoding encoding = Encoding.ASCII;
		byte[] bytes = new byte[6];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = encoding.GetString(bytes, 0, 6);
		bytes[0] = packet[9];
		string result = encoding.GetString(bytes, 0, 1);
		// Response bytes 47, 58 and 60 are dropped without raising an event.
		switch (bytes[0])
		{
		case 47:
		case 58:
		case 60:
			break;
		default:
		{
			HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, result);
			ReceiverResponse(e);
			break;
		}
		}
	}

	private unsafe void BuildEnhStdPollingMessage(int messageType, byte* packet)
	{
		// idBytes is reused as scratch space later; only its first 6 bytes are the ID.
		byte[] idBytes = new byte[15];
		byte[] dataBytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			idBytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(idBytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			dataBytes[i] = packet[11 + i];
		}
		for (int i = 0; i < 15; i++)
		{
			idBytes[i] = dataBytes[i];
		}
		// The 16th data byte (packet offset 26) is both the filter and, for message type 132, the
		// single-character response.
		switch (dataBytes[15])
		{
		case 47:
		case 58:
		case 60:
			break;
		default:
		{
			// The first 15 data bytes are mapped through caNXTMap and raised as ID data for every
			// message type that passes the filter.
			string text = MakeString(dataBytes, 0, 15, caNXTMap);
			HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, text);
			IDDataData(e);
			if (messageType == 132)
			{
				idBytes[0] = dataBytes[15];
				string response = Encoding.ASCII.GetString(idBytes, 0, 1);
				HIDResponseEventArgs e2 = new HIDResponseEventArgs(serialNumber, id, response);
				ReceiverResponse(e2);
			}
			break;
		}
		}
	}

	private unsafe void BuildUserAreaMessage(byte* packet)
	{
		byte[] bytes = new byte[32];
		for (int i = 0; i < 32; i++)
		{
			bytes[i] = packet[3 + i];
		}
		UserArea = MakeString(bytes, 0, 32, caXRMap);
	}

	private unsafe void BuildVersionMessage(byte* packet)
	{
		byte[] bytes = new byte[3];
		bytes[0] = packet[3];
		// Version becomes three characters: packet[3], byte 46, packet[4].
		bytes[1] = 46;
		bytes[2] = packet[4];
		Version = Encoding.ASCII.GetString(bytes, 0, 3);
	}

	private unsafe void BuildHIDVersionMessage(byte* packet)
	{
	}

	private unsafe void BuildNXTTestMessage(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			bytes[i] = packet[11 + i];
		}
		int number = 0;
		// Data bytes 2–7 are read as six ASCII decimal digits, for example "001234" gives 1234.
		// Non-digit bytes can push the value out of range, and any result outside 0–999999 becomes
		// 0.
		for (int i = 0; i < 6; i++)
		{
			number = number * 10 + bytes[i + 2] - 48;
		}
		if (number < 0)
		{
			number = 0;
		}
		else if (number > 999999)
		{
			number = 0;
		}
		NXTTestResponseEventArgs e = new NXTTestResponseEventArgs(serialNumber, id, bytes, packet[9], number);
		NXTTestMessage(e);
	}

	private unsafe void BuildNXTTestBlock(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			bytes[i] = packet[11 + i];
		}
		// The first data byte is passed as the type value, and the whole 16-byte data block goes
		// with it.
		NXTTestResponseEventArgs e = new NXTTestResponseEventArgs(serialNumber, id, bytes, bytes[0]);
		NXTTestBlock(e);
	}

	private unsafe void BuildNXTTestSend(byte* packet)
	{
		// A 16-bit big-endian packet number: 0 is the header, 65535 (255 * 256 + 255) is the end
		// marker, and any other value is a 16-byte data chunk.
		int packetNumber = packet[9] * 256 + packet[10];
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string key = Encoding.ASCII.GetString(bytes, 0, 6);
		PacketData value = null;
		if (!oLargePackets.ContainsKey(key))
		{
			// End marker for an ID that was already delivered and has no open transfer: the same
			// positive ack is queued again and no event is raised.
			if (packetNumber == 65535 && oLastLargeSend.ContainsKey(key))
			{
				// Ack and nak frames are 36 bytes: bytes 2, 84, the 6-character ID, 118, a status
				// byte (1 ack, 0 nak), 25 bytes of 32, then 3.
				byte[] ack = new byte[36];
				ack[0] = 2;
				ack[1] = 84;
				for (int i = 0; i < 6; i++)
				{
					ack[i + 2] = (byte)key[i];
				}
				ack[8] = 118;
				ack[9] = 1;
				for (int i = 0; i < 25; i++)
				{
					ack[i + 10] = 32;
				}
				ack[35] = 3;
				oMessages.Enqueue(ack);
				return;
			}
			value = new PacketData();
			value.Buffer = new byte[2048];
			value.Length = 0;
			value.FinalLength = 0;
			value.PacketCount = -1;
			oLargePackets.Add(key, value);
		}
		else
		{
			oLargePackets.TryGetValue(key, out value);
		}
		// Any new traffic for this ID ends the re-ack window for its previous transfer.
		if (oLastLargeSend.ContainsKey(key))
		{
			oLastLargeSend.Remove(key);
		}
		if (packetNumber == 0)
		{
			value.Length = 0;
			for (int i = 0; i < 12; i++)
			{
				bytes[i] = packet[11 + i];
			}
			value.PacketCount = 0;
			// The first four header bytes are an uppercase hex length, and non-hex characters
			// count as 0. For example "01A0" gives ((0*16+1)*16+10)*16+0 = 416.
			for (int i = 0; i < 4; i++)
			{
				byte digit = bytes[i];
				if (digit > 47 && digit < 59)
				{
					bytes[i] = (byte)(digit - 48);
				}
				else if (digit > 64 && digit < 71)
				{
					bytes[i] = (byte)(digit - 55);
				}
				else
				{
					bytes[i] = 0;
				}
			}
			value.FinalLength = ((bytes[0] * 16 + bytes[1]) * 16 + bytes[2]) * 16 + bytes[3];
			// The code is taken from bytes 4–9, which the hex conversion above did not overwrite.
			value.Code = Encoding.ASCII.GetString(bytes, 4, 6);
			// The buffer gets 16 spare bytes so the last chunk fits even when the length is not a
			// multiple of 16.
			value.Buffer = new byte[value.FinalLength + 16];
		}
		else if (packetNumber == 65535)
		{
			int checksum = 0;
			// A transfer that ended short of its announced length is treated as broken.
			if (value.Length < value.FinalLength)
			{
				value.PacketCount = -1;
			}
			for (int i = 0; i < 12; i++)
			{
				bytes[i] = packet[11 + i];
			}
			int packetCount = value.PacketCount;
			if (packetCount != -1)
			{
				int finalLength = value.FinalLength;
				byte[] buffer = value.Buffer;
				// The checksum is the byte sum of the announced length, modulo 256, compared with
				// packet[14]. _FailCRC forces this check to fail.
				for (int i = 0; i < finalLength; i++)
				{
					checksum = buffer[i] + checksum;
				}
				checksum %= 256;
			}
			if (checksum == bytes[3] && packetCount != -1 && !_FailCRC)
			{
				NXTTestResponseEventArgs e = new NXTTestResponseEventArgs(serialNumber, key, value.Buffer, (byte)1, value.FinalLength);
				NXTTestSend(e);
				byte[] ack = new byte[36];
				ack[0] = 2;
				ack[1] = 84;
				for (int i = 0; i < 6; i++)
				{
					ack[i + 2] = (byte)key[i];
				}
				ack[8] = 118;
				ack[9] = 1;
				for (int i = 0; i < 25; i++)
				{
					ack[i + 10] = 32;
				}
				ack[35] = 3;
				oMessages.Enqueue(ack);
				if (!oLastLargeSend.ContainsKey(key))
				{
					// Recording the time makes a repeated end marker for this ID get
					// re-acknowledged instead of reassembled again.
					oLastLargeSend.Add(key, DateTime.Now);
				}
			}
			else
			{
				byte[] nak = new byte[36];
				nak[0] = 2;
				nak[1] = 84;
				for (int i = 0; i < 6; i++)
				{
					nak[i + 2] = (byte)key[i];
				}
				nak[8] = 118;
				nak[9] = 0;
				for (int i = 0; i < 25; i++)
				{
					nak[i + 10] = 32;
				}
				// The nak carries the computed checksum when it is above 6, otherwise 255. Bytes
				// 11–12 carry PacketCount with the high bit set. For PacketCount -1, -1 / 256 +
				// 128 = 128 and (byte)(-1 % 256) = 255.
				if (checksum > 6)
				{
					nak[10] = (byte)checksum;
				}
				else
				{
					nak[10] = byte.MaxValue;
				}
				nak[11] = (byte)(value.PacketCount / 256 + 128);
				nak[12] = (byte)(value.PacketCount % 256);
				nak[35] = 3;
				oMessages.Enqueue(nak);
			}
			// The transfer is removed after either an ack or a nak, so the sender must restart
			// from the header.
			oLargePackets.Remove(key);
		}
		else if (value.Length <= value.FinalLength)
		{
			int packetCount = value.PacketCount;
			if (packetCount > -1)
			{
				// Only the next expected chunk is stored, at (n - 1) * 16. For example chunk 3
				// goes at offset 32. A repeated or older chunk is ignored, while a gap marks the
				// transfer broken until the next header.
				if (packetCount == packetNumber - 1)
				{
					value.PacketCount = packetNumber;
					for (int i = 0; i < 16; i++)
					{
						bytes[i] = packet[11 + i];
					}
					int offset = packetNumber * 16 - 16;
					for (int i = 0; i < 16; i++)
					{
						value.Buffer[offset + i] = bytes[i];
					}
					value.Length += 16;
				}
				else if (packetCount < packetNumber)
				{
					value.PacketCount = -1;
				}
			}
		}
	}

	private unsafe void BuildNXTTestResponse(byte* packet)
	{
		PacketData value = null;
		// Decimal-weighted number: packet[9] * 100 + packet[10], so an end marker of 255, 255
		// gives 25755.
		int packetNumber = packet[9] * 100 + packet[10];
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string key = Encoding.ASCII.GetString(bytes, 0, 6);
		// Reassembly is used only when packet[9] is 0 or packet[10] is 255. Other packets are
		// single responses that carry packet[9] and packet[10] as values.
		if (packet[9] != 0 && packet[10] != 255)
		{
			for (int i = 0; i < 16; i++)
			{
				bytes[i] = packet[11 + i];
			}
			NXTTestResponseEventArgs e = new NXTTestResponseEventArgs(serialNumber, key, bytes, packet[9], (int)packet[10]);
			NXTTestResponse(e);
		}
		else
		{
			if (!oLargePackets.ContainsKey(key))
			{
				value = new PacketData();
				value.Buffer = new byte[2048];
				value.Length = 0;
				value.FinalLength = 0;
				value.Location = 0;
				value.PacketCount = -1;
				oLargePackets.Add(key, value);
			}
			else
			{
				oLargePackets.TryGetValue(key, out value);
			}
			if (packetNumber == 0)
			{
				value.Length = 0;
				for (int i = 6; i < 16; i++)
				{
					bytes[i] = packet[3 + i];
				}
				value.PacketCount = 0;
				// The header length is four ASCII decimal digits at packet offsets 11–14; an
				// invalid or negative value gives length 0.
				if (!int.TryParse(Encoding.ASCII.GetString(bytes, 8, 4), out value.FinalLength) || value.FinalLength < 0)
				{
					value.FinalLength = 0;
				}
				// Location comes from packet offset 15 and is reported with the finished transfer.
				value.Location = bytes[12];
				value.Buffer = new byte[value.FinalLength + 16];
			}
			else if (packetNumber == 25755)
			{
				if (value.Length < value.FinalLength)
				{
					value.PacketCount = -1;
				}
				// No checksum is used here. A broken transfer stays in oLargePackets until a later
				// header for the same ID resets it.
				if (value.PacketCount != -1)
				{
					// The completed buffer is raised with type 246 and the stored Location.
					NXTTestResponseEventArgs e2 = new NXTTestResponseEventArgs(serialNumber, key, value.Buffer, (byte)246, value.Location);
					NXTTestResponse(e2);
					oLargePackets.Remove(key);
				}
			}
			else if (value.Length <= value.FinalLength)
			{
				int packetCount = value.PacketCount;
				if (packetCount > -1)
				{
					if (packetCount == packetNumber - 1)
					{
						value.PacketCount = packetNumber;
						for (int i = 0; i < 16; i++)
						{
							bytes[i] = packet[11 + i];
						}
						int offset = packetNumber * 16 - 16;
						for (int i = 0; i < 16; i++)
						{
							value.Buffer[offset + i] = bytes[i];
						}
						value.Length += 16;
					}
					else if (packetCount < packetNumber)
					{
						value.PacketCount = -1;
					}
				}
			}
		}
	}

	private unsafe void BuildChannelMessage(byte* packet)
	{
		byte[] bytes = new byte[3];
		bytes[0] = packet[3];
		bytes[1] = packet[4];
		bytes[2] = packet[5];
		Channel = Encoding.ASCII.GetString(bytes, 0, 3);
	}

	private unsafe void BuildAlphaDataMsg(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			bytes[i] = packet[11 + i];
		}
		string data = MakeString(bytes, 0, 16, caXRMap);
		HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, data);
		AlphaDataData(e);
	}

	private unsafe void BuildAlphaDataNXTMsg(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			bytes[i] = packet[11 + i];
		}
		string data = MakeString(bytes, 0, 16, caNXTMap);
		HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, data);
		AlphaDataData(e);
	}

	private unsafe void BuildPresenterMsg(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		byte key = packet[26];
		if (key < 32)
		{
			bytes[0] = (byte)(key + 48);
		}
		else
		{
			bytes[0] = key;
		}
		string data = Encoding.ASCII.GetString(bytes, 0, 1);
		HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, data);
		PresentationData(e);
	}

	private unsafe void BuildMultiDigitMsg(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			bytes[i] = packet[11 + i];
		}
		string data = Encoding.ASCII.GetString(bytes, 0, 16);
		HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, data);
		MultiDigitData(e);
	}

	private unsafe void BuildQuestionDataMsg(byte* packet)
	{
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string id = Encoding.ASCII.GetString(bytes, 0, 6);
		for (int i = 0; i < 16; i++)
		{
			bytes[i] = packet[11 + i];
		}
		string data = MakeString(bytes, 0, 16, caXRMap);
		HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, id, data);
		QuestionDataData(e);
	}

	private unsafe void BuildUserDataMsg2(byte* packet, int length, int reserved)
	{
		PacketData value = null;
		int packetNumber = packet[9] * 100 + packet[10];
		byte[] bytes = new byte[16];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string key = Encoding.ASCII.GetString(bytes, 0, 6);
		if (!oLargePackets.ContainsKey(key))
		{
			value = new PacketData();
			value.Buffer = new byte[2048];
			value.Length = 0;
			value.FinalLength = 0;
			oLargePackets.Add(key, value);
		}
		else
		{
			oLargePackets.TryGetValue(key, out value);
		}
		// Same header and end-marker numbering as BuildNXTTestResponse; this handler also requires
		// a checksum at packet offset 14.
		if (packetNumber == 0)
		{
			value.Length = 0;
			for (int i = 6; i < 16; i++)
			{
				bytes[i] = packet[3 + i];
			}
			value.PacketCount = 0;
			if (!int.TryParse(Encoding.ASCII.GetString(bytes, 8, 4), out value.FinalLength) || value.FinalLength < 0)
			{
				value.FinalLength = 0;
			}
			value.Buffer = new byte[value.FinalLength + 16];
		}
		else if (packetNumber == 25755)
		{
			int checksum = 0;
			if (value.Length < value.FinalLength)
			{
				value.PacketCount = -1;
			}
			int packetCount = value.PacketCount;
			if (packetCount != -1)
			{
				int dataLength = value.Length;
				byte[] buffer = value.Buffer;
				// The sum covers Length, the bytes actually received in 16-byte steps, including
				// any padding past FinalLength.
				for (int i = 0; i < dataLength; i++)
				{
					checksum = buffer[i] + checksum;
				}
				checksum %= 256;
			}
			if (checksum == packet[14] && packetCount != -1 && !_FailCRC)
			{
				int field = 0;
				int start = 0;
				string first = "";
				string second = first;
				int position = 0;
				// The payload is split at byte 9. The first two fields are kept; the third is
				// everything after the last separator, so fields in between are lost. For example
				// "a\tb\tc" yields a, b and c. Text with no separator leaves the first two fields
				// empty.
				for (; position < value.FinalLength; position++)
				{
					byte[] buffer = value.Buffer;
					if (buffer[position] == 9)
					{
						switch (field)
						{
						case 0:
							first = MakeString(buffer, start, position - start, caXRMap);
							break;
						case 1:
							second = MakeString(buffer, start, position - start, caXRMap);
							break;
						}
						start = position + 1;
						field++;
					}
				}
				string third = MakeString(value.Buffer, start, position - start, caXRMap);
				string separator = "\t";
				HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, key, first + separator + second + separator + third);
				UserDataData(e);
			}
			oLargePackets.Remove(key);
		}
		else if (value.Length < value.FinalLength)
		{
			// Chunks are appended at Length regardless of their number. An out-of-order chunk is
			// still stored, but it marks the transfer broken.
			for (int i = 0; i < 16; i++)
			{
				value.Buffer[value.Length + i] = packet[11 + i];
			}
			int packetCount = value.PacketCount;
			if (packetCount > -1)
			{
				int sequence = packet[9] * 100 + packet[10];
				if (packetCount == sequence - 1)
				{
					value.PacketCount = sequence;
				}
				else if (packetCount < packetNumber)
				{
					value.PacketCount = -1;
				}
			}
			value.Length += 16;
		}
		else
		{
			value.PacketCount = -1;
		}
	}

	private unsafe void BuildSingleDataMsg(byte* packet, int length, int reserved)
	{
		PacketData value = null;
		int packetNumber = packet[9] * 100 + packet[10];
		byte[] bytes = new byte[24];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string key = Encoding.ASCII.GetString(bytes, 0, 6);
		if (!oLargePackets.ContainsKey(key))
		{
			value = new PacketData();
			value.Buffer = new byte[2048];
			value.Length = 0;
			value.FinalLength = 0;
			oLargePackets.Add(key, value);
		}
		else
		{
			oLargePackets.TryGetValue(key, out value);
		}
		if (packetNumber == 0)
		{
			value.Length = 0;
			for (int i = 6; i < 20; i++)
			{
				bytes[i] = packet[3 + i];
			}
			value.PacketCount = 0;
			if (!int.TryParse(Encoding.ASCII.GetString(bytes, 8, 4), out value.FinalLength) || value.FinalLength < 0)
			{
				value.FinalLength = 0;
			}
			// The header's eight characters at packet offsets 15–22 become Code, which is passed
			// as the question field of the event.
			value.Code = Encoding.ASCII.GetString(bytes, 12, 8);
			value.Buffer = new byte[value.FinalLength + 16];
		}
		else if (packetNumber == 25755)
		{
			int checksum = 0;
			int packetCount = value.PacketCount;
			// No length-completeness check is made here; the checksum over the received Length
			// bytes and PacketCount decide delivery.
			if (packetCount != -1)
			{
				int dataLength = value.Length;
				byte[] buffer = value.Buffer;
				for (int i = 0; i < dataLength; i++)
				{
					checksum = buffer[i] + checksum;
				}
				checksum %= 256;
			}
			if (checksum == packet[14] && packetCount != -1 && !_FailCRC)
			{
				string data = MakeString(value.Buffer, 0, value.FinalLength, caXRMap);
				HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, key, data, value.Code, 0);
				SingleDigitTestData(e);
			}
			oLargePackets.Remove(key);
		}
		else
		{
			int sequence = packet[9] * 100 + packet[10];
			int packetCount = value.PacketCount;
			if (packetCount > -1)
			{
				if (packetCount == sequence - 1)
				{
					if (value.Length < value.FinalLength)
					{
						value.PacketCount = sequence;
						for (int i = 0; i < 16; i++)
						{
							value.Buffer[value.Length + i] = packet[11 + i];
						}
						value.Length += 16;
					}
					else
					{
						value.PacketCount = -1;
					}
				}
				else if (packetCount != sequence)
				{
					value.PacketCount = -1;
				}
			}
		}
	}

	private unsafe void BuildLargePacketMsg(int messageType, byte* packet, int length, int reserved)
	{
		PacketData value = null;
		int packetNumber = packet[9] * 100 + packet[10];
		byte[] bytes = new byte[24];
		for (int i = 0; i < 6; i++)
		{
			bytes[i] = packet[3 + i];
		}
		string key = Encoding.ASCII.GetString(bytes, 0, 6);
		if (!oLargePackets.ContainsKey(key))
		{
			value = new PacketData();
			value.Buffer = new byte[2048];
			value.Length = 0;
			value.FinalLength = 0;
			oLargePackets.Add(key, value);
		}
		else
		{
			oLargePackets.TryGetValue(key, out value);
		}
		if (packetNumber == 0)
		{
			value.Length = 0;
			for (int i = 6; i < 20; i++)
			{
				bytes[i] = packet[3 + i];
			}
			value.PacketCount = 0;
			if (!int.TryParse(Encoding.ASCII.GetString(bytes, 8, 4), out value.FinalLength) || value.FinalLength < 0)
			{
				value.FinalLength = 0;
			}
			value.Code = Encoding.ASCII.GetString(bytes, 12, 8);
			value.Buffer = new byte[value.FinalLength + 16];
		}
		else if (packetNumber == 25755)
		{
			int checksum = 0;
			if (value.Length < value.FinalLength)
			{
				value.PacketCount = -1;
			}
			if (value.PacketCount != -1)
			{
				int finalLength = value.FinalLength;
				byte[] buffer = value.Buffer;
				for (int i = 0; i < finalLength; i++)
				{
					checksum = buffer[i] + checksum;
				}
				checksum %= 256;
			}
			// The string is built before the check, using caNXTMap over the announced length.
			string data = MakeString(value.Buffer, 0, value.FinalLength, caNXTMap);
			if (checksum == packet[14] && value.PacketCount != -1 && !_FailCRC)
			{
				HIDResponseEventArgs e = new HIDResponseEventArgs(serialNumber, key, data, value.Code, 0);
				// Only message types 109, 128 and 134 raise an event; a verified transfer of any
				// other type is discarded.
				switch (messageType)
				{
				case 109:
					MultiDigitTestData(e);
					break;
				case 128:
					QuestionDataData(e);
					break;
				case 134:
					AlphaDataData(e);
					break;
				}
			}
			oLargePackets.Remove(key);
		}
		else
		{
			int packetCount = value.PacketCount;
			if (packetCount > -1)
			{
				if (packetCount == packetNumber - 1)
				{
					int offset = packetNumber * 16 - 16;
					// Chunks are placed by number, but only if they fit inside the buffer sized at
					// the header; a chunk that would overflow it breaks the transfer.
					if (offset + 16 <= value.Buffer.Length)
					{
						value.PacketCount = packetNumber;
						for (int i = 0; i < 16; i++)
						{
							value.Buffer[offset + i] = packet[11 + i];
						}
						value.Length += 16;
					}
					else
					{
						value.PacketCount = -1;
					}
				}
				else if (packetCount < packetNumber)
				{
					value.PacketCount = -1;
				}
			}
		}
	}

	/// <summary>
	/// Skips the first two bytes of the report. The caller must ensure Length + 2 bytes are
	/// readable.
	/// </summary>
	private unsafe byte[] GetNetBytes(byte* Buffer, int Length)
	{
		byte[] bytes = new byte[Length];
		for (int i = 0; i < Length; i++)
		{
			bytes[i] = Buffer[2 + i];
		}
		return bytes;
	}

	private unsafe byte[] GetPacketBytes(byte* Buffer, int Length)
	{
		byte[] bytes = new byte[Length];
		for (int i = 0; i < Length; i++)
		{
			bytes[i] = Buffer[2 + i];
		}
		return bytes;
	}

	private string MakeString(byte[] Data, int iStart, int iCount, char[] Map)
	{
		char[] chars = new char[iCount];
		// An empty map turns each byte into the char with the same code. Otherwise the byte value
		// indexes Map, so Map must cover every byte value that can occur.
		if (Map.Length == 0)
		{
			for (int i = 0; i < iCount; i++)
			{
				chars[i] = (char)Data[i + iStart];
			}
		}
		else
		{
			for (int i = 0; i < iCount; i++)
			{
				chars[i] = Map[Data[i + iStart]];
			}
		}
		return new string(chars);
	}

	protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
	{
		if (disposing)
		{
			// Only an explicit Dispose releases resources; a call with disposing false does
			// nothing.
			ReleaseResources();
		}
	}

	public void Dispose()
	{
		Dispose(true);
		GC.SuppressFinalize(this);
	}
}
