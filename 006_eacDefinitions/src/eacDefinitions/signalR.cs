namespace eacDefinitions
{
    /// <summary>
    /// signal r class holding data for connecting to 
    /// </summary>
    public class signalR
    {
        /// <summary>
        /// holds name
        /// </summary>
        public string NAME;
        /// <summary>
        /// holds address
        /// </summary>
        public string ADDRESS;
        /// <summary>
        /// a class to hold data for connecting via SignalR
        /// </summary>
        /// <param name="name"></param>
        /// <param name="address"></param>
        public signalR(string name, string address)
        {
            NAME = name;
            ADDRESS = address;
        }
    }
}
