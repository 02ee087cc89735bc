/*
 * Frames a JSON payload for TCP. Byte 0 is STX, byte 1 is the message type, bytes 2–5 hold
 * packetId as four lowercase ASCII hex digits, UTF-8 text starts at byte 6, and the last byte is
 * ETX. GetBytes builds this layout and Load reads it back.
 */
using System;
using System.Text;
using Newtonsoft.Json;

namespace ValreNia.Messages
{
    class TCPWrapperMessage
    {
        public byte messageType;

        public int packetId;
        /// <summary>
        /// Set to the local time when the object is created, and left out of JSON.
        /// </summary>
        [JsonIgnore]
        internal DateTime sentTime = DateTime.Now;

        public string message;
        public Boolean wasAcknowledged = false;
        public string response;

        public static TCPWrapperMessage Load(byte[] data)
        {
            TCPWrapperMessage msg = new TCPWrapperMessage();
            try
            {

                // Bytes 0 and the last byte are skipped without being checked.
                msg.messageType = data[1];
                // For example, the ASCII text "001a" parses to packetId 26.
                msg.packetId = int.Parse(Encoding.UTF8.GetString(data, 2, 4), System.Globalization.NumberStyles.HexNumber);

                // The payload runs from byte 6 up to, but not including, the final ETX byte.
                msg.message = Encoding.UTF8.GetString(data, 6, data.Length - 7);
            }
            catch (Exception e)
            {
                // A short array or non-hex id text ends up here, and the method returns null.
                msg = null;
            }
            return msg;
        }

        public static TCPWrapperMessage CreateStandardMessage(RPMessage internalMessage)
        {
            return new TCPWrapperMessage { packetId = RemotePollClient.GetPacketId(), messageType = RemotePollClient.NUL, message = JsonConvert.SerializeObject(internalMessage) };
        }

        public static TCPWrapperMessage CreateControlMessage(ControlMessage internalMessage)
        {
            // Control messages use type ENQ, while standard messages use NUL.
            return new TCPWrapperMessage { messageType = RemotePollClient.ENQ, message = JsonConvert.SerializeObject(internalMessage), packetId = RemotePollClient.GetPacketId() };
        }

        public static TCPWrapperMessage CreateAckMessage(int PacketId)
        {
            TCPWrapperMessage msg = new TCPWrapperMessage();
            msg.messageType = RemotePollClient.ACK;
            msg.packetId = PacketId;
            return msg;
        }

        public byte[] GetBytes()
        {
            byte[] data;
            if (message != null)
            {
                byte [] bytes = Encoding.UTF8.GetBytes(message);
                data = new byte[bytes.Length + 7];
                Array.Copy(bytes, 0, data, 6, bytes.Length);
            }
            else
            {
                // An ack has no text, so its frame is only the 7 framing bytes.
                data = new byte[7];
            }
            data[0] = RemotePollClient.STX;
            data[1] = messageType;
            // packetId 26 becomes "001a", filling bytes 2–5.
            Array.Copy(Encoding.UTF8.GetBytes(packetId.ToString("x4")), 0, data, 2, 4);
            data[data.Length - 1] = RemotePollClient.ETX;
            return data;
        }

        
    }

}
