/*
 * getBelmemexAgent passes the agent UUID to the PdO object, taken from ReferenceHolder at
 * construction, and returns its DataSet unchanged.
 */
using System.Data;

using BelteDor.Agent;
using ZenroLin;
using ZenroLin.AssetManager;

using belmemex.util;

namespace LantaNor.Agent {
    public class AgentInfoDAL : IAgentInfoRepository {
        public IPdL PdO { get; set; }

        public AgentInfoDAL() {
            PdO = ReferenceHolder.Pdl;
        }

        public DataSet getBelmemexAgent(string agent_uuid)
        {
            return PdO.getBelmemexAgent(agent_uuid);
        }
    }
}
