namespace eacDefinitions
{
    /// <summary>
    /// eac Bus used for 
    /// </summary>
    public class eacBus
    {
        /// <summary>
        /// receiver topic
        /// </summary>
        public string RECEIVER_TOPIC;
        /// <summary>
        /// sender Topic
        /// </summary>
        public string SENDER_TOPIC;
        /// <summary>
        /// adsress of bus (mosquitto address)
        /// </summary>
        public string ADDRESS;
        /// <summary>
        /// class for connecting to eac bus
        /// </summary>
        /// <param name="sender_topic"></param>
        /// <param name="receiver_topic"></param>
        /// <param name="address"></param>
        public eacBus(string sender_topic, string receiver_topic, string address)
        {
            SENDER_TOPIC = sender_topic;
            RECEIVER_TOPIC = receiver_topic;
            ADDRESS = address;
        }
    }
}
