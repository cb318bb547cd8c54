using System;
using Microsoft.AspNet.SignalR.Client;

namespace eacMangement
{
    /// <summary>
    /// The console's connection to the EAC's SignalR hub ("EACHub" on the hub process SignalRSelfHost). Each command goes
    /// out as a BOD (eacDefinitions.bodInterface) through the hub's methods Send (every client), SendToOthers (every
    /// client but this one) and SendToClient (one client by its connection id); the hub hands it on through the
    /// clients' method addMessage, whose text is given to the callback. A send does not wait for the hub's answer: the
    /// client hands the messages that come before it to the callback on its own thread, where the console marshals them to
    /// its window's thread (Invoke), the thread the send is made from.
    /// </summary>
    public class signalRChatClient
    {
        public const string HUB_NAME = "EACHub";
        public const string CLIENT_METHOD = "addMessage";

        private HubConnection _connection;
        private IHubProxy _hub;
        private Action<string> _onMessage;

        public signalRChatClient(string url, string connectMessage, Action<string> onMessage, ref bool connected)
        {
            _onMessage = onMessage;
            connected = false;
            _connection = new HubConnection(url);
            _hub = _connection.CreateHubProxy(HUB_NAME);
            _hub.On<string>(CLIENT_METHOD, message => _onMessage?.Invoke(message));
            try
            {
                _connection.Start().Wait();
                connected = _connection.State == ConnectionState.Connected;
                if (connected && !string.IsNullOrEmpty(connectMessage))
                {
                    SendToOtherClients("syncStatus", "\"message\" : \"" + connectMessage + "\"");
                }
            }
            catch (Exception)
            {
                connected = false;
            }
        }

        public void disconnect()
        {
            _connection.Stop();
        }

        public void sendToAllClient(string interfaceName, string noun)
        {
            _hub.Invoke("Send", buildMessage(interfaceName, noun));
        }

        public void SendToOtherClients(string interfaceName, string noun)
        {
            _hub.Invoke("SendToOthers", buildMessage(interfaceName, noun));
        }

        public void SendToSpecificClient(string clientId, string interfaceName, string noun)
        {
            _hub.Invoke("SendToClient", clientId, buildMessage(interfaceName, noun));
        }

        /// <summary>A noun that is already a whole BOD of this interface goes as it is; any other is wrapped.</summary>
        private static string buildMessage(string interfaceName, string noun)
        {
            if (noun.TrimStart().StartsWith("{\"" + interfaceName + "\""))
            {
                return noun;
            }
            return new eacDefinitions.bodInterface(interfaceName, noun).getJsonString;
        }
    }
}
