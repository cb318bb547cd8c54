using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Net;
using Microsoft.Azure.ServiceBus;
using Microsoft.Azure.ServiceBus.Management;


namespace busInterface
{
    

    public class bus
    {
        /// <summary>
        /// Shared by every bus instance because the field is static; ProcessMessagesAsync hands
        /// each incoming message to every non-null entry in this list.
        /// </summary>
        private static List<Object> _parentObjectList = new List<Object>();//store objects that are using the bus like frmLogIn, car interface, etc.

        private static bool _logErrors = false;
        private static string _logFileFullPath = "";
        private static long _maxfileSizeInBytes = 2000000;

        public string _serviceBusAddress = "";
        public string _senderTopicName = "";
        public string _receiverTopicName = "";
        public string _subscriptionUserName;

        /// <summary>
        /// Both clients are static, so every bus instance shares one receiver and one sender; a
        /// second instance reuses whichever clients were created first.
        /// </summary>
        static ISubscriptionClient _subscriptionClient;
        static ITopicClient _topicClient;




        public bus()
        {
        }//end bus constructor

        public bus(ref Object parent_object, string bus_connection_addess, string bus_topic_name, string subscription_user_name)
        {
            InitializeBus(ref parent_object, bus_connection_addess, bus_topic_name, subscription_user_name);
        }//end bus constructor

        public bus(ref Object parent_object, string bus_connection_addess, string bus_receiver_topic_name, string bus_sender_topic_name, string subscription_user_name)
        {
            InitializeBus(ref parent_object, bus_connection_addess, bus_receiver_topic_name, bus_sender_topic_name, subscription_user_name);
        }//end bus constructor

        //need to initialize bus within constructors which call other end points
        public void InitializeBus(ref Object parent_object, string bus_connection_addess, string bus_receiver_and_sender_topic_name, string subscription_user_name)
        {
            InitializeBus(ref parent_object, bus_connection_addess, bus_receiver_and_sender_topic_name, bus_receiver_and_sender_topic_name, subscription_user_name);
        }//end function
        /// <summary>
        /// Runs the same setup as the address-only overload, and also registers parent_object so it
        /// receives incoming messages.
        /// </summary>
        public void InitializeBus(ref Object parent_object, string bus_connection_addess, string bus_receiver_topic_name,
                 string bus_sender_topic_name, string subscription_user_name, bool use_tls_1_and_2_default = true)
        {
            AddObjectToParentList(ref parent_object);

            if (use_tls_1_and_2_default)
            {
                try
                {
                    // The flags are ORed in, so protocols already enabled stay on; this setting is
                    // process-wide and affects every connection in the application.
                    ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                }
                catch (Exception)
                {
                }
            }

            _serviceBusAddress = bus_connection_addess;
            _senderTopicName = bus_sender_topic_name;
            _receiverTopicName = bus_receiver_topic_name;
            _subscriptionUserName = subscription_user_name;
        }//end function initializeBus

        public void InitializeBus(string bus_connection_addess, string bus_topic_name, string subscription_user_name, bool use_tls_1_and_2_default = true)//for testing/future
        {
            InitializeBus(bus_connection_addess, bus_topic_name, bus_topic_name, subscription_user_name, use_tls_1_and_2_default);
        }//end function InitializeBus

        public void InitializeBus(string bus_connection_addess, string bus_receiver_topic_name, string bus_sender_topic_name,
                                     string subscription_user_name, bool use_tls_1_and_2_default = true)
        {
            if (use_tls_1_and_2_default)
            {
                try
                {
                    ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                }
                catch (Exception)
                {
                }
            }

            _serviceBusAddress = bus_connection_addess;
            _senderTopicName = bus_sender_topic_name;
            _receiverTopicName = bus_receiver_topic_name;
            _subscriptionUserName = subscription_user_name;
        }//end function initializeBus

        #region log errors

        public void LogErrors(string log_full_path)
        {
            _logErrors = true;

            // Only an empty string picks the automatic dated path; any other value is used exactly
            // as given.
            if (log_full_path == "")
            {
                log_full_path = GetCurrentLogDateLogName();
            }

            _logFileFullPath = log_full_path;

        }//end function LogErrors

        private static string GetCurrentLogDateLogName(string  eam_serial_number = "")
        {
            string log_full_path = "";
            string file_date = "";
            string file_name = "";
            int file_count = 0;
            bool file_valid = false;

            DirectoryInfo dir_info = new DirectoryInfo(@"c:\");
            if (eam_serial_number != "")
            {
                file_name = eam_serial_number + "_";
            }

            try
            {
                DateTime date_now = DateTime.Now;
                date_now = date_now.Date;
                // Slashes in the culture's short date become underscores, so the date can be used
                // as a folder and file name; other separators pass through unchanged.
                file_date = date_now.ToShortDateString().Replace('/', '_');
                log_full_path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs");
                if (!Directory.Exists(log_full_path))
                {
                    Directory.CreateDirectory(log_full_path);
                }
                log_full_path = Path.Combine(log_full_path, file_date);
                if (!Directory.Exists(log_full_path))
                {
                    Directory.CreateDirectory(log_full_path);
                }
                log_full_path = Path.Combine(log_full_path, "BUS_ServiceLog_" + file_name + file_date);
                // Ends at the first suffix that is either missing or under the size limit; it runs
                // once per call, so a file picked here may grow past the limit later.
                do
                {
                    string new_log_name = log_full_path + "_" + file_count.ToString("000") + ".xml";
                    if (File.Exists(new_log_name))
                    {
                        FileInfo file_info = new FileInfo(new_log_name);
                        long file_size = file_info.Length;
                        // A file of 2,000,000 bytes or more counts as full, so the numeric suffix
                        // moves on, e.g. _000.xml full leads to _001.xml.
                        if (file_size >= _maxfileSizeInBytes)
                        {
                            ++file_count;
                        }
                        else
                        {
                            log_full_path = new_log_name;
                            file_valid = true;
                        }
                    }
                    else
                    {
                        log_full_path = new_log_name;
                        file_valid = true;
                    }
                } while (!file_valid);
            }
            catch (Exception)
            {
                // On any file system error the path is empty, and WriteToFile then fails inside
                // its own catch, so nothing gets logged.
                log_full_path = "";
            }

            return log_full_path;
        }

        public static void WriteToFile(string message_to_log)
        {
            // Stays a no-op until LogErrors has been called, and every write error is swallowed so
            // logging never throws to the caller.
            if (_logErrors)
            {
                string log_full_path = _logFileFullPath;
                try
                {
                    if (!File.Exists(_logFileFullPath))
                    {
                        // Create a file to write to. 
                        using (StreamWriter sw = File.CreateText(log_full_path))
                        {
                            sw.WriteLine(message_to_log);
                        }
                    }
                    else
                    {
                        using (StreamWriter sw = File.AppendText(log_full_path))
                        {
                            sw.WriteLine(message_to_log);
                        }
                    }
                }
                catch (Exception)
                {
                }
            }
        }//end function WriteToFile

        #endregion

        public void AddObjectToParentList(ref Object parent_object)
        {
            // Adds each object at most once; when it takes a new entry it also tries to give the
            // object a fresh BUS_GUID_UUID for later lookups.
            if ((bool)_parentObjectList.Contains(parent_object) == false)
            {
                try
                {
                Guid uuid_guid = Guid.NewGuid();
                ((dynamic)parent_object).BUS_GUID_UUID = uuid_guid.ToString();
                }
                catch (Exception)
                {
                }
                _parentObjectList.Add(parent_object);
            }
        }//end function addObjectToParentList

        public object GetObjectFromParentList(string guid_uuid)
        {
            Object returned_object = null;
            foreach (Object current_object in _parentObjectList)
            {
                try
                {
                    if (current_object != null)
                    {
                        // Objects lacking BUS_GUID_UUID throw here; the error is logged and the
                        // search moves on to the next entry.
                        if ((bool)(((dynamic)current_object).BUS_GUID_UUID == guid_uuid) == true)
                        {
                            returned_object = current_object;
                            //found correct object
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    WriteToFile("ERROR getObjectFromParentList - " + ex.Message);
                }
            }

            return returned_object;
        }//end function getObjectFromParentList

        public void RemoveObjectFromParentList(string guid_uuid)
        {
            foreach (Object current_object in _parentObjectList)
            {
                try
                {
                    if (current_object != null)
                    {
                        if ((bool)(((dynamic)current_object).BUS_GUID_UUID == guid_uuid) == true)
                        {
                            // Removing while iterating is allowed only because the break right
                            // after it leaves the loop before the enumerator moves again.
                            _parentObjectList.Remove(current_object);
                            //found correct object
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    WriteToFile("ERROR removeParentClass - " + ex.Message);
                }
            }
        }//end function RemoveObjectFromParentList


        #region setup and intialize listeners/subscribers

        public void InitializeBusListener(int subscription_time_span = 120)
        {
            InitializeListener(subscription_time_span);
        }//end function (overloaded)

        private void InitializeListener(int subscription_time_span)
        {
        
            
            try
            {
                
                //create subscription if it doesn't exist, all passed messages from senders will go to other end points
                CreateListenerTopicSubscriptions(subscription_time_span);

                //setup the client to receive messages, it will read from the topic subscription
                if (_subscriptionClient == null)
                {
                    // The subscription name is the user name, so each user gets a single
                    // subscription on the receiver topic.
                    _subscriptionClient = new SubscriptionClient(_serviceBusAddress, _receiverTopicName, _subscriptionUserName);
                    // Register subscription message handler and receive messages in a loop.
                    RegisterOnMessageHandlerAndReceiveMessages();
                }
            }
            catch (Exception ex)
            {
                WriteToFile("ERROR initializing listener - " + ex.Message);
            }
        }//end function initializeListener

        private int CreateListenerTopicSubscriptions(int subscription_time_span)
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> subscription_exists_task = client.SubscriptionExistsAsync(_receiverTopicName, _subscriptionUserName);
            // Blocks the calling thread until the service replies; a service failure arrives as an
            // AggregateException.
            subscription_exists_task.Wait();
            bool is_subscription_exists = subscription_exists_task.Result;

            //if topic subscription with the user-specified name doesn't exist, create it
            if (!is_subscription_exists)
            {
                // Create the topic subscription.
                var subscription = new SubscriptionDescription(_receiverTopicName, _subscriptionUserName)
                {
                    AutoDeleteOnIdle = TimeSpan.FromMinutes(subscription_time_span)
                };
                client.CreateSubscriptionAsync(subscription).Wait();
                // Returns 1 when the subscription was created here and 0 when it already existed.
                return 1;
            }
            else
            {
                return 0;
            }
        }//end function createListenerTopicSubscriptions


        public void RemoveListenerSubscription()
        {
            // The returned task is discarded, so callers cannot tell when the delete has finished
            // or whether it failed.
            RemoveReceiverTopicSubscriptions();
        }//end function

        public async Task RemoveReceiverTopicSubscriptions()
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> subscription_exists_task = client.SubscriptionExistsAsync(_receiverTopicName, _subscriptionUserName);
            subscription_exists_task.Wait();
            bool is_subscription_exists = subscription_exists_task.Result;

            //If topic subscription with the user-specified name exists, remove it
            if (is_subscription_exists)
            {
                client.DeleteSubscriptionAsync(_receiverTopicName, _subscriptionUserName).Wait();
            }
        }//end remove topic subscription


        /// <summary>
        /// Register Message Handler and Receiver
        /// </summary>
        private static void RegisterOnMessageHandlerAndReceiveMessages()
        {
            // Configure the message handler options in terms of exception handling, number of concurrent messages to deliver            
            var messageHandlerOptions = new MessageHandlerOptions(ExceptionReceivedHandler)
            {
                // Maximum number of Concurrent calls to the callback `ProcessMessagesAsync`, set to 1 for simplicity.
                // Set it according to how many messages the application wants to process in parallel.
                MaxConcurrentCalls = 1,

                // Indicates whether MessagePump should automatically complete the messages after returning from User Callback.
                // False below indicates the Complete will be handled by the User Callback as in `ProcessMessagesAsync` below.
                AutoComplete = false
            };

            // Register the function that will process messages
            _subscriptionClient.RegisterMessageHandler(ProcessMessagesAsync, messageHandlerOptions);
        }

        #endregion end setup and intialize listeners/subscribers

        public void InitializeBusSender()
        {
            try
            {
                // Blocks until the async setup finishes; a failure is logged and then rethrown to
                // the caller.
                InitializeBusSender(false).GetAwaiter().GetResult();
            }
            catch (System.Exception ex)
            {
                WriteToFile("ERROR InitializeBusSender - " + ex.Message);
                throw;
            }
        }//end functioninitializeBus

        public async Task InitializeBusSender(bool create_sender_subscription)
        {
            if (create_sender_subscription)
            {
                await CreateSenderTopicSubscriptions();
            }

            

            // The first retry has no backoff, later ones back off exponentially up to 30 seconds,
            // and there are at most 10 retries per operation.
            RetryPolicy policy = new RetryExponential(minimumBackoff: TimeSpan.Zero, maximumBackoff:TimeSpan.FromSeconds(30), maximumRetryCount: 10);

            // Create topic client for each sender, need to intialize publisher
            
            try
            {
                _topicClient = new TopicClient(_serviceBusAddress, _senderTopicName, policy);
            }
            catch (Exception ex)
            {
                // Logs only the inner exception text, which is empty when there is no inner
                // exception.
                WriteToFile("ERROR initializing TopicClient - " + ex.InnerException?.ToString());
                throw;
            }
        }//end function InitializeBusSender

        public async Task CreateSenderTopicSubscriptions()
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> subscription_exists_task = client.SubscriptionExistsAsync(_senderTopicName, _subscriptionUserName);
            subscription_exists_task.Wait();
            bool is_subscription_exists = subscription_exists_task.Result;

            if (!is_subscription_exists)
            {
                client.CreateSubscriptionAsync(new SubscriptionDescription(_senderTopicName, _subscriptionUserName)).Wait();
            }
        }//end function createTopicSubscription

        public void RemoveSenderTopicSubscriptions()
        {
            // Skips the removal when no address was ever set, because creating a ManagementClient
            // needs a connection string.
            if(_serviceBusAddress == "")
            {
                //bus never initialized for sender, just skip the remove of subscription
                return;
            }

            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> subscription_exists_task = client.SubscriptionExistsAsync(_senderTopicName, _subscriptionUserName);
            subscription_exists_task.Wait();
            bool is_subscription_exists = subscription_exists_task.Result;

            //If topic subscription with the user-specified name exists, remove it
            if (is_subscription_exists)
            {
                //no check around this as we may not have a connection to bus any more
                client.DeleteSubscriptionAsync(_senderTopicName, _subscriptionUserName);//delete topic subscription
            }
        }//end remove topic subscription

        /// <summary>
        /// Checks the sender topic only, not the receiver topic.
        /// </summary>
        public bool CheckIfTopicSubscriptionExists()
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> subscription_exists_task = client.SubscriptionExistsAsync(_senderTopicName, _subscriptionUserName);
            subscription_exists_task.Wait();
            bool is_subscription_exists = subscription_exists_task.Result;
            return is_subscription_exists;
        }//end function CheckIfTopicSubscriptionExists

        public bool CheckIfTopicSubscriptionExists(string service_bus_address, string sender_topic_name, string subscription_user_name)
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(service_bus_address);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> subscription_exists_task = client.SubscriptionExistsAsync(sender_topic_name, subscription_user_name);
            subscription_exists_task.Wait();
            bool is_subscription_exists = subscription_exists_task.Result;
            return is_subscription_exists;
        }//end function CheckIfTopicSubscriptionExists

        public bool CheckIfSenderTopicExists(ref string error_message)
        {
            bool is_topic_exists = CheckIfTopicExists(_senderTopicName, ref error_message);
            return is_topic_exists;
        }//end function checkIfTopicExists

        public bool CheckIfReceiverTopicExists(ref string error_message)
        {
            bool is_topic_exists = CheckIfTopicExists(_receiverTopicName, ref error_message);
            return is_topic_exists;
        }//end function checkIfTopicExists

        /// <summary>
        /// Returns false both when the topic is missing and when the check fails; error_message is
        /// set only in the second case.
        /// </summary>
        private bool CheckIfTopicExists(string topic_name, ref string error_message)
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic with the given name exists.
            try
            {
                Task<bool> is_topic_exists_task = client.TopicExistsAsync(topic_name);
                is_topic_exists_task.Wait();
                bool is_topic_exists = is_topic_exists_task.Result;
                return is_topic_exists;
            }
            catch (Exception ex)
            {
                // The inner exception usually holds the real service error, because Wait wraps
                // failures in an AggregateException.
                if(ex.InnerException != null)
                {
                    error_message = ex.InnerException.Message;
                }
                else
                {
                    error_message = ex.Message;
                }
                
                return false;
            }
        }//end function checkIfTopicExists


        /// <summary>
        /// Process Messages
        /// </summary>
        private static async Task ProcessMessagesAsync(Message bus_message, CancellationToken cancellation_token)
        {
            // Process the Messages recieved.
            await _subscriptionClient.CompleteAsync(bus_message.SystemProperties.LockToken);

            // Walks from the last entry to the first, so the most recently registered parent
            // object gets each message first.
            int current_index = _parentObjectList.Count - 1;
            while (current_index >= 0)
            {
                try
                {
                    if (_parentObjectList[current_index] != null)
                    {
                        string response_message = "";
                        ((dynamic)_parentObjectList[current_index]).receiveBusMessage(System.Text.Encoding.UTF8.GetString(bus_message.Body), ref response_message);
                        // An empty reply means nothing is sent back; a non-empty reply goes out on
                        // the sender topic once per replying object.
                        if (response_message != "")
                        {
                            if (_topicClient != null)//we may not have initialized the bus for sending a return message, but we should at least get our work done for sender side
                            {
                                Message return_message = new Message(System.Text.Encoding.UTF8.GetBytes(response_message));
                                await _topicClient.SendAsync(return_message);
                            }
                        }
                        else
                        {
                            //no response, don't send right back
                        }
                    }
                }
                catch (Exception ex)
                {
                    WriteToFile("ERROR ProcessMessagesAsync - " + ex.Message);
                }
                current_index--;
            }

            return;
        }//end function ProcessMessagesAsync

        /// <summary>
        /// Send Messages
        /// </summary>
        static async Task SendMessagesAsync(string bus_message)
        {
            try
            {
                var message = new Message(System.Text.Encoding.UTF8.GetBytes(bus_message));
                await _topicClient.SendAsync(message);
            }
            catch (Exception ex)
            {
                WriteToFile("ERROR SendMessagesAsync - " + ex.StackTrace);
            }


        }//end function SendMessagesAsync

        public void SendMessage(string bus_message)
        {
            try
            {
                // Returns without sending when InitializeBusSender has not run, and writes a log
                // line saying so.
                if (_topicClient == null)
                {
                    WriteToFile("ERROR SendMessage - _topicClient is null. InitializeBusSender may not have been called.");
                    return;
                }
                var message = new Message(System.Text.Encoding.UTF8.GetBytes(bus_message));
                // Fire-and-forget: the method returns before the send completes, and a failed send
                // only shows up in the log.
                _topicClient.SendAsync(message).ContinueWith(t =>
                {
                    if (t.IsFaulted)
                    {
                        WriteToFile("ERROR SendMessage async - " + t.Exception?.InnerException?.Message);
                    }
                }, TaskContinuationOptions.OnlyOnFaulted);
            }
            catch (Exception ex)
            {
                WriteToFile("ERROR SendMessage - " + ex.GetType().FullName + ": " + ex.Message);
                if (ex.InnerException != null)
                {
                    WriteToFile("ERROR SendMessage inner - " + ex.InnerException.GetType().FullName + ": " + ex.InnerException.Message);
                }
            }
        }

        /// <summary>
        /// Receive-pump errors are dropped here: nothing is logged and nothing is rethrown.
        /// </summary>
        private static Task ExceptionReceivedHandler(ExceptionReceivedEventArgs exceptionReceivedEventArgs)
        {
            ExceptionReceivedContext context = exceptionReceivedEventArgs.ExceptionReceivedContext;
            
            return Task.CompletedTask;
        }//end function

        public async Task CloseComponent()
        {
            await ListenerCleanup();
        }//end function

        public async Task ListenerCleanup()
        {
            // Deletes both the sender and the receiver subscription for this user before the
            // receive client is closed.
            DeleteTopicSubscriptions();
            // A bus set up only for sending has no listener, so there is no receive client to close.
            if (_subscriptionClient != null)
            {
                await _subscriptionClient.CloseAsync();
                _subscriptionClient = null;
            }
            // The sending process is shut down too (the program's close calls this for both), and a later
            // InitializeBusListener/InitializeBusSender makes new clients.
            if (_topicClient != null)
            {
                await _topicClient.CloseAsync();
                _topicClient = null;
            }
        }//end function

        public void DeleteTopicSubscriptions()
        {
            // Create a new management client, to talk with the service bus and create topics with subscriptions.
            ManagementClient client = new ManagementClient(_serviceBusAddress);
            // Determine whether a topic subscription with the user-specified name exists.
            Task<bool> sender_subscription_exists_task = client.SubscriptionExistsAsync(_senderTopicName, _subscriptionUserName);
            sender_subscription_exists_task.Wait();
            bool is_sender_subscription_exists = sender_subscription_exists_task.Result;
            
            //If topic subscription with the user-specified name exists, remove it
            if (is_sender_subscription_exists)
            {
                client.DeleteSubscriptionAsync(_senderTopicName, _subscriptionUserName).Wait();//delete topic subscription
            }

            Task<bool> receiver_subscription_exists_task = client.SubscriptionExistsAsync(_receiverTopicName, _subscriptionUserName);
            receiver_subscription_exists_task.Wait();
            bool is_receiver_subscription_exists = receiver_subscription_exists_task.Result;

            //If topic subscription with the user-specified name exists, remove it
            if (is_receiver_subscription_exists)
            {
                client.DeleteSubscriptionAsync(_receiverTopicName, _subscriptionUserName).Wait();//delete topic subscription
            }

        }//end function

        #region unused messages with/without ref
        public void setUiRef(Object UI_obj)
        {
        }//end function

        public void setpdoRef(Object pdo_obj)
        {
        }//end function

        public Object setReportRef
        {
            set
            {
            }
        }//end setter

        public string setLocation
        {
            set
            {
            }
        }//end setter
        #endregion

    }//end class bus
}//end namespace
