/*
 * Seeds one asset schedule at site S4 and one audit row for it. It then checks that the
 * SchedulerBL summary joins in the last names of the planning and assigned agents, and that the
 * audit list turns audit type code 13 into the text "Completed".
 */
using BelteDor.Scheduler;
using Xunit;

namespace BelteDor.Tests
{
    /// <summary>The schedule centre's reads: SchedulerBL over SchedulerDAL over the data layer (summary with names, audits).</summary>
    [Collection("analyst")]
    public class SchedulerJobsTests
    {
        readonly AnalystFixture _f;

        public SchedulerJobsTests(AnalystFixture f)
        {
            _f = f;
        }

        [Fact]
        public void AnAssetsSchedulesComeWithTheirNamesAgentsAndAudits()
        {
            var scheduler = new SchedulerBL(new LantaNor.Scheduler.SchedulerDAL());
            string asset = _f.AddAsset("S4", "Compressor 2");
            // Two agents keep the roles apart: the planner is both by_agent_uuid and agent_uuid,
            // while the tester is the assigned agent and the audit's author.
            string planner = _f.AddAgent("plan", "Pat", "Planner"), tester = _f.AddAgent("test", "Tim", "Tester");
            _f.Exec("INSERT INTO as_schedule (asset_UUID, asset_org_site, user_tag_ident, gmt_created, scheduled_date, by_agent_uuid, assigned_agent_uuid, agent_uuid, as_sched_config_id) VALUES (@p0, 'S4', 'Quarterly check', '2024-02-01', '2024-03-01', @p1, @p2, @p1, 0)",
                asset, planner, tester);
            // The schedule id is generated by the database, so it is read back as the highest id;
            // the audit row and both reads depend on it.
            int id = System.Convert.ToInt32(_f.Scalar("SELECT MAX(as_schedule_id) FROM as_schedule"));
            // Audit type code 13 is the case the later assertion expects to read as "Completed".
            _f.Exec("INSERT INTO as_schedule_audit (as_schedule_id, asset_UUID, asset_org_site, gmt_audit, as_sched_audit_db_site, as_sched_audit_db_id, as_sched_audit_type_code, by_agent_uuid, by_agent_site, ordering_seq) VALUES (@p0, @p1, 'S4', '2024-03-02', '0000000000000000', 0, 13, @p2, 'S4', 1)",
                id, asset, tester);

            var schedule = Assert.Single(scheduler.GetAsScheduleSummaryList("S4", asset, false));
            Assert.Equal(id, schedule.assetScheduleId);
            Assert.Equal("Quarterly check", schedule.scheduleName);
            Assert.Equal("Planner", schedule.byAgentLastName);
            Assert.Equal("Tester", schedule.assignedAgentLastName);

            // The audit list takes the schedule id as a string, plus the site and the asset.
            var audit = Assert.Single(scheduler.GetAssetscheduleAuditList(id.ToString(), "S4", asset));
            Assert.Equal("Completed", audit.auditStatusString);
            Assert.Equal("S4", audit.byAgentSite);
        }
    }
}
