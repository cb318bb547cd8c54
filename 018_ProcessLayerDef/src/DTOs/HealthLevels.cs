/*
 * Holds a single numeric value as text, empty by default.
 */
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class HealthLevels {
        public string numeric = "";
        public HealthLevels(){}
    }
}
