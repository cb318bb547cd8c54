using System.Data;
using BelteDor.Agent;

namespace BelteDor.Agent
{
    /// <summary>
    /// Passes agent lookups to the agent info repository.
    /// </summary>
    public class AgentInfoBL
    {
        /// <summary>
        /// Gets or sets the agent information repository.
        /// </summary>
        /// <value>
        /// The agent information repository.
        /// </value>
        public IAgentInfoRepository AgentInfoRepository { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="AgentInfoBL"/> class.
        /// </summary>
        /// <param name="agentInfoRepository">The agent information repository.</param>
        public AgentInfoBL(IAgentInfoRepository agentInfoRepository)
        {
            // No null check; a null repository fails on first call.
            this.AgentInfoRepository = agentInfoRepository;
        }

        /// <summary>
        /// Gets the agent information set for the provided agent_uuid.
        /// </summary>
        /// <param name="agent_uuid">The agent_uuid.</param>
        /// <returns></returns>
        public DataSet getBelmemexAgent(string agent_uuid)
        {
            return AgentInfoRepository.getBelmemexAgent(agent_uuid);
        }
    }
}
