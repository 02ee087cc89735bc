/*
 * Turns JSON control messages into typed objects. The converter loads the JSON, reads its
 * "messageType" value and picks ConnectionRequest or Status for the matching constants, or a plain
 * ControlMessage for any other value. It then copies the JSON fields onto that instance.
 * ControlMessage holds the type-name constants, and its nested subclasses carry the extra fields
 * for particular types.
 */
using System;
using System.Net.Sockets;
using Lorvonia.TTSessionLibrary;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace ValreNia.Messages
{
    class ControlMessageJSONConverter : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            // Matches ControlMessage and every subclass, including the nested ones.
            return (typeof(ControlMessage).IsAssignableFrom(objectType));
        }

        public override object
               ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            ControlMessage message = null;
            try
            {
                JObject linkedObject = JObject.Load(reader);
                // If the JSON has no "messageType", no instance is created and null is returned.
                if (linkedObject["messageType"] != null)
                {
                    switch (linkedObject["messageType"].ToString())
                    {
                        case ControlMessage.CONNECTION_REQUEST:
                            message = new ControlMessage.ConnectionRequest();
                            break;
                        case ControlMessage.STATUS:
                            message = new ControlMessage.Status();
                            break;
                        // Other types, such as CONNECTION_ACCEPTED, KEEP_ALIVE or DISCONNECT,
                        // become a plain ControlMessage, so only messageType is kept from their
                        // JSON.
                        default:
                            message = new ControlMessage();
                            break;
                    }

                    // A fresh reader over the loaded object is needed because JObject.Load has
                    // already consumed the original reader.
                    serializer.Populate(linkedObject.CreateReader(), message);
                }
            }
            catch (Exception ignore)
            {
            }
            return message;
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new NotImplementedException();
        }
    }

    public class ControlMessage
    {
        public const String KEEP_ALIVE = "KEEP_ALIVE";
        public const String CONNECTION_REQUEST = "CONNECTION_REQUEST";
        public const String CONNECTION_ACCEPTED = "CONNECTION_ACCEPTED";
        public const String STATUS = "STATUS";
        public const String DISCONNECT = "DISCONNECT";


        public String messageType;

        /// <summary>
        /// Every value, CONNECTION_ACCEPTED included, yields a plain ControlMessage that carries
        /// only the type string, never a subclass.
        /// </summary>
        public static ControlMessage Create(String type)
        {

            switch (type)
            {
                case CONNECTION_ACCEPTED:
                    return new ControlMessage { messageType = type };
                default:
                    return new ControlMessage { messageType = type };
            }
        }

        public class ConnectionRequest : ControlMessage
        {
            public String description;
            public double commVersion;
            public string appName;
            public string appVersion;
            public string appId;
        }

        public class ConnectionAccepted : ControlMessage
        {
            /// <summary>
            /// Starts at 1 unless set otherwise after construction.
            /// </summary>
            public double commVersion = 1;  
        }

        public class Status : ControlMessage
        {
            /// <summary>
            /// Counts that come from the JSON of a STATUS message.
            /// </summary>
            public long responseCount;
            public long queueCount;
        }
    }

}
