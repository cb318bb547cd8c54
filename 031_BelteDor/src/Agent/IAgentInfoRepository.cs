using System.Data;

namespace BelteDor.Agent
{
    /// <summary>
    /// Repository interface for Agent information
    /// </summary>
    public interface IAgentInfoRepository
    {
        /// <summary>
        /// Gets the Agent information for the provided agent_UUID.
        /// </summary>
        /// <param name="agent_uuid">The agent_uuid.</param>
        /// <returns></returns>
        DataSet getBelmemexAgent(string agent_uuid);
    }
}
