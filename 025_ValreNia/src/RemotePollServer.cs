/*
 * Holds the static server state for remote polling. StartServer records the caller's dispatcher,
 * starts RemotePollTCPListener and broadcasts a waiting state. Calls such as StartPolling,
 * EndPolling and ShowReview go through SendStateMessage, which saves the message as currentState
 * and queues it on every active client. Clients replay currentState to newly connected peers.
 * Submitted data comes back from client worker threads via the dispatcher into HandleMessage,
 * which raises ResponseReceived for each response that matches the last opened poll.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using ValreNia.Messages;
using System.Windows.Threading;
using Lorvonia.TTSessionLibrary; 

namespace ValreNia
{
    public static class RemotePollServer
    {
        #region Properties and Events

        public static bool IsEnabled { get { return isEnabled; } }

        public static ReadOnlyCollection<RemotePollClient> Clients
        {
            get
            {
                // Wraps the live Values of activeClients rather than copying them, so the contents
                // change as clients come and go; callers that iterate should hold the
                // activeClients lock, as HaveResponsesCleared does.
                return new ReadOnlyCollection<RemotePollClient>(RemotePollClient.activeClients.Values);
            }
        }

        public delegate void ClientsChangedDelegate();
        public static event ClientsChangedDelegate ClientsChanged;

        public delegate void ResponseReceivedDelegate(ResponseModel response);
        public static event ResponseReceivedDelegate ResponseReceived;

        #endregion

        #region Public interface

        public static void HandleClientsChanged()
        {
            if (RemotePollServer.ClientsChanged != null)
            {
                RemotePollServer.ClientsChanged.Invoke();
            }
        }

        public static void HandleMessage(RPMessage message)
        {
            if (message.type == "SUBMIT_DATA")
            {
                if (ResponseReceived != null)
                {
                    SubmitDataMessage newMessage = (SubmitDataMessage)message;
                    if (newMessage != null)
                    {
                        // Responses are forwarded only if they belong to the question of the last
                        // opened poll, so late answers to an earlier poll are dropped.
                        if (newMessage.responseData != null && newMessage.responseData.bundledResponses != null && lastPollingState != null && newMessage.responseData.questionId == lastPollingState.question.id)
                        {
                            foreach (var response in newMessage.responseData.bundledResponses)
                            {
                                ResponseReceived.Invoke(response);
                            }
                        }
                    }
                }
            }
        }

        public static void StartServer(int port)
        {
            // Captured on the calling thread; clients post their UI notifications and data through
            // this dispatcher.
            dispatcher = Dispatcher.CurrentDispatcher;

            RemotePollTCPListener.Port = (ushort)port;
            RemotePollTCPListener.Start();
            WaitingState("Waiting for Presenter");
            isEnabled = true;
        }

        public static void StopServer()
        {
            // Cleared first, so the disconnects below post no UI callbacks.
            dispatcher = null;
            // Copied before iterating, because each Disconnect removes the client from
            // activeClients.
            foreach (RemotePollClient client in new List<RemotePollClient>(RemotePollClient.Active.ToArray()))
            {
                client.Disconnect();
            }

            RemotePollTCPListener.Stop();
            isEnabled = false;
            if (monitorShown)
            {
                ShutdownMonitor();
            }
        }

        // Kept apart from StopServer: MonitorWindow is WPF, which Mono can't load, and only a shown monitor needs closing.
        static void ShutdownMonitor()
        {
            MonitorWindow.ShutdownMonitor();
        }

        public static void StartPolling(ITTQuestion question)
        {
            // Unsupported question types give null, in which case nothing is sent and
            // lastPollingState keeps its old value.
            var q = GenerateRWQuestion(question, null);
            if (q != null)
            {
                var newPoll = new OpenPolling()
                {
                    type = "PRESENTATION_POLLING",
                    question = q,
                };
                // Saved so that HandleMessage can match incoming responses against this question's
                // id.
                lastPollingState = newPoll;
                SendStateMessage(newPoll);
            }
        }

        public static void EndPolling(string message)
        {
            SendStateMessage(new GenericMessage()
            {
                type = "POLLING_CLOSED",
                message = message
            });
        }

        public static void ShowReview()
        {
            SendStateMessage(new RPMessage()
            {
                type = "REVIEW"
            });
        }

        public static void WaitingState(string message)
        {
            SendStateMessage(new GenericMessage()
            {
                type = "WAITING",
                message = message
            });
        }

        public static void ResetSession(string message)
        {
            SendStateMessage(new GenericMessage()
            {
                type = "RESET_SESSION",
                message = message,
            });
        }

        /// <summary>
        /// Waits up to timeout ms for every active client to report QUEUE_CLEAR after the last poll
        /// broadcast. It returns true at once when no clients are connected, and false without
        /// checking when timeout is zero or less.
        /// </summary>
        public static bool HaveResponsesCleared(int timeout)
        {
            DateTime waitStart = DateTime.Now;
            bool allCleared = false;
            while (!allCleared && (DateTime.Now - waitStart).TotalMilliseconds < timeout)
            {
                allCleared = true;
                lock (RemotePollClient.activeClients)
                {
                    foreach (RemotePollClient client in Clients)
                    {
                        allCleared = allCleared && client.receivedQueueClear;
                    }
                }
                // Pumps the Windows Forms message loop so that the UI stays responsive while
                // waiting.
                System.Windows.Forms.Application.DoEvents();
            }
            return allCleared;
        }

        #endregion

        #region Enums

        public interface RPClientInfo
        {
            string Name { get; }
            RPClientStatus Status { get; }
            RPClientHealth Health { get; }
            int DeviceCount { get; }
        }

        /// <summary>
        /// Declaration order matters: MonitorWindow sorts clients by these values.
        /// </summary>
        public enum RPClientStatus
        {
            DISCONNECTED,
            DISCONNECTING,
            CONNECTING,
            CONNECTED,
            LOST,
        }

        public enum RPClientHealth
        {
            WEAK,
            FAIR,
            GOOD,
            STRONG,
        }

        #endregion

        #region Internal

        /// <summary>
        /// The last state broadcast, which each client sends again right after its
        /// CONNECTION_REQUEST.
        /// </summary>
        internal static RPMessage currentState = null;
        internal static OpenPolling lastPollingState = null;
        internal static bool isEnabled = false;
        internal static Dispatcher dispatcher = null;
        /// <summary>
        /// Set by MonitorWindow.DisplayMonitor; StopServer reads it to decide whether to close the
        /// monitor.
        /// </summary>
        internal static bool monitorShown = false;

        static void SendStateMessage(RPMessage message)
        {
            currentState = message;
            SendMessage(message);
        }

        static void SendMessage(RPMessage message)
        {
            lock (RemotePollClient.activeClients)
            {
                foreach (RemotePollClient client in RemotePollClient.activeClients.Values)
                {
                    // A new poll resets each client's flag, so HaveResponsesCleared waits for that
                    // client's next QUEUE_CLEAR.
                    if (message.type == "PRESENTATION_POLLING")
                    {
                        client.receivedQueueClear = false;
                    }
                    client.SendMessage(message);
                }
            }
        }

        /// <summary>
        /// Converts a session question into the wire model. Choice-style types become
        /// MULTIPLE_CHOICE and text-style types become TEXT; any other type returns null. Display
        /// strings are capped at 50 characters, and the question text at 300.
        /// </summary>
        internal static OpenPolling.QuestionModel GenerateRWQuestion(ITTQuestion question, string overrideHTML)
        {
            OpenPolling.QuestionModel newQuestion = null;


            switch (question.TPQuestionType)
            {
                case TTQuestionType.SingleResponse:
                case TTQuestionType.PriorityRanking:
                case TTQuestionType.Matching:
                case TTQuestionType.MultiResponse:
                    newQuestion = new OpenPolling.QuestionModel()
                    {
                        type = "MULTIPLE_CHOICE",
                    };

                    if (question.TPQuestionType == TTQuestionType.Matching)
                    {
                        newQuestion.matching = new List<OpenPolling.MatchModel>();
                        MatchingQuestion q = (MatchingQuestion)(question.Base);
                        for (int i = 0; i < q.MatchCount; i++)
                        {
                            OpenPolling.MatchModel match = new OpenPolling.MatchModel()
                            {
                                displayText = q[i].Text,
                                bulletText = q.GetMatchBullet(i),
                            };
                            if (match.displayText != null && match.displayText.Length > 50)
                            {
                                match.displayText = match.displayText.Substring(0, 50);
                            }
                            newQuestion.matching.Add(match);
                        }
                    }

                    ITTMultiChoiceQuestion multiQuestion = (ITTMultiChoiceQuestion)question;
                    if (multiQuestion.AnswerCount > 0)
                    {
                        newQuestion.answers = new List<OpenPolling.AnswerModel>();
                        for (int i = 0; i < multiQuestion.AnswerCount; i++)
                        {
                            OpenPolling.AnswerModel answer = new OpenPolling.AnswerModel()
                            {
                                displayValue = multiQuestion.MultichoiceBase.GetBullet(i),
                            };
                            if (multiQuestion.MultichoiceBase.BulletStyle == TTBulletStyle.NUMERIC_ZERO)
                            {
                                // NUMERIC_ZERO bullets send 0-based indexes; other styles send
                                // (i+1)%10, so the answers send "1" to "9", then "0" for the tenth
                                // and "1" again for the eleventh.
                                answer.transmitValue = i.ToString();
                            }
                            else
                            {
                                answer.transmitValue = ((i + 1) % 10).ToString();
                            }
                            if (multiQuestion.IsPictureQuestion)
                            {
                                answer.text = "[Image]";
                            }
                            else
                            {
                                answer.text = multiQuestion.MultichoiceBase.get_Answers(i).Text;
                            }
                            if (answer.text != null && answer.text.Length > 50)
                            {
                                answer.text = answer.text.Substring(0, 50);
                            }
                            newQuestion.answers.Add(answer);
                        }
                    }

                    newQuestion.allowDuplicates = multiQuestion.MultichoiceBase.AllowDuplicates;
                    newQuestion.responseLimit = multiQuestion.MultichoiceBase.ResponseLimit;
                    newQuestion.anonymous = question.Base.Anonymous;
                    if (question.TPQuestionType == TTQuestionType.SingleResponse)
                    {
                        // Only SingleResponse questions carry the first-response-only setting in
                        // the choice branch.
                        newQuestion.firstResponseOnly = question.Base.FirstResponseOnly;
                    }
                    break;
                case TTQuestionType.Numeric:
                case TTQuestionType.ShortAnswer:
                case TTQuestionType.Essay:
                    // Text answers allow a single response with no duplicates; the maximum length
                    // and capitalization depend on the subtype below.
                    newQuestion = new OpenPolling.QuestionModel()
                    {
                        type = "TEXT",
                        anonymous = question.Base.Anonymous,
                        firstResponseOnly = question.Base.FirstResponseOnly,
                        responseLimit = 1,
                        allowDuplicates = false,
                    };

                    switch (question.TPQuestionType)
                    {
                        case TTQuestionType.ShortAnswer:
                            newQuestion.responseType = "ALPHA_NUMERIC";
                            newQuestion.length = 5000;
                            newQuestion.autoCapitalization = "NONE";
                            break;
                        case TTQuestionType.Essay:
                            newQuestion.responseType = "ALPHA_NUMERIC";
                            newQuestion.length = 5000;
                            newQuestion.autoCapitalization = "SENTENCES";
                            break;
                        case TTQuestionType.Numeric:
                            newQuestion.responseType = "NUMERIC";
                            newQuestion.length = 16;
                            break;
                    }
                    break;
            }

            if (newQuestion != null)
            {
                newQuestion.id = question.Base.GUID.ToString();
                {
                    newQuestion.questionText = question.Text;
                    if (newQuestion.questionText != null && newQuestion.questionText.Length > 300)
                    {
                        newQuestion.questionText = newQuestion.questionText.Substring(0, 300);
                    }
                }
            }

            return newQuestion;
        }

        #endregion

    }
}
