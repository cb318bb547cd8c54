/*
 * Pairs an agent's org site with its id; the constructor stores both values exactly as given.
 */
namespace ZenroLin.AgentInfo
{
    public class CurrentAgentInfo
    {
        public string AgentOrgSite { get; set; }
        public string AgentId { get; set; }

        public CurrentAgentInfo(string agentOrgSite, string agentId)
        {
            this.AgentOrgSite = agentOrgSite;
            this.AgentId = agentId; 
        }
    }
}
