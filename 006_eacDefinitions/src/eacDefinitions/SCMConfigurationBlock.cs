/*
 * Carries an SCM's installed location, its voltage configuration and an optional phase
 * configuration.
 */
namespace eacDefinitions
{
    public class SCMConfigurationBlock
    {
        public int scm_installed_location { get; set; }
        public int? phase_configuration { get; set; }
        public int voltage_configuration { get; set; }
    }
}
