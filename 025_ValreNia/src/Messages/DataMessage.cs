/*
 * Reads data messages by their "type" field into SubmitDataMessage for "SUBMIT_DATA" or a plain
 * RPMessage for any other value. It also defines the payload models that travel in these messages:
 * bundled device responses, result tallies, the question sent when polling opens, and correct
 * answers. Each RPMessage takes an id from one static counter shared by all instances when it is
 * constructed.
 */
using System;
using System.Net.Sockets;
using Lorvonia.TTSessionLibrary;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.Collections.Generic;

namespace ValreNia.Messages
{
    class DataMessageJSONConverter : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return (typeof(RPMessage).IsAssignableFrom(objectType));
        }

        public override object
               ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            RPMessage message = null;
            try
            {
                JObject linkedObject = JObject.Load(reader);
                // Without a "type" field the result stays null.
                if (linkedObject["type"] != null)
                {
                    String messageType = linkedObject["type"].ToString();
                    switch (messageType)
                    {
                        case "SUBMIT_DATA":
                            message = new SubmitDataMessage();
                            break;
                        // Types other than "SUBMIT_DATA" keep only type and id here, even when a
                        // subclass such as GenericMessage or OpenPolling exists for them.
                        default:
                            message = new RPMessage();
                            break;
                    }

                    // Fields present in the JSON overwrite those set at construction, including
                    // id.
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

    public class RPMessage
    {
        public String type;
        static int _rpMessageId = 100;
        /// <summary>
        /// Each read advances the counter. Starting from 100 the first id is 101, ids then climb to
        /// 30001, and the read after 30001 resets to 100 and returns 100, so ids stay within
        /// 100..30001.
        /// </summary>
        public static int RPMessageId
        {
            get
            {
                if (_rpMessageId > 30000) _rpMessageId = 100;
                else _rpMessageId++;
                return _rpMessageId;
            }
        }
        
        /// <summary>
        /// Runs on every construction, including during deserialization, so each new instance takes
        /// a counter value.
        /// </summary>
        public int id = RPMessageId;
    }



    class SubmitDataMessage : RPMessage
    {
        public ResponseDataModel responseData;

    }

    /// <summary>
    /// One question id together with responses from possibly several devices or users.
    /// </summary>
    class ResponseDataModel
    {
        public String questionId;
        public List<ResponseModel> bundledResponses;
    }

    public class ResponseModel
    {
        public String deviceId;
        public String userId;
        public List<String> responses;
        public int elapsedTime;
    }

    public class GenericMessage : RPMessage
    {
        public String message;
    }

    public class ReviewResultsMessage : RPMessage
    {
        public List<ResultModel> values;

        public class ResultModel
        {
            public String label;
            /// <summary>
            /// Fields missing from the JSON stay 0, while an explicit JSON null makes them null.
            /// </summary>
            public double? count = 0;
            public double? percent = 0;
        }
    }

    public class OpenPolling : RPMessage
    {
        public QuestionModel question;

        public class QuestionModel
        {
            public String id;
            public String htmlUrl;
            public String questionText;
            public Boolean anonymous;
            public Boolean firstResponseOnly;
            public String type;
            /// <summary>
            /// Defaults to one response per user, with duplicates off, unless the JSON sets these
            /// values.
            /// </summary>
            public int? responseLimit = 1;
            public Boolean? allowDuplicates = false;
            public List<MatchModel> matching;
            public List<AnswerModel> answers;
            public String responseType;
            public int? length;
            public String autoCapitalization;
        }

        public class MatchModel
        {
            public String bulletText;
            public String displayText;
        }

        public class AnswerModel
        {
            public String displayValue;
            public String transmitValue;
            public String text;
        }

    }

    public class ReviewCorrectMessage : RPMessage
    {
        public List<String> correctAnswerList;

        /// <summary>
        /// The range bounds are kept as strings, not numbers.
        /// </summary>
        public String rangeMin;
        public String rangeMax;
    }

}
