using System;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// The identity provider's OIDC discovery document could not be retrieved in
    /// time or at all.
    /// </summary>
    public class DiscoveryUnavailableException : Exception
    {
        /// <summary>
        /// Used when discovery timed out, with no inner exception.
        /// </summary>
        public DiscoveryUnavailableException(string message) : base(message) { }
        public DiscoveryUnavailableException(string message, Exception inner) : base(message, inner) { }
    }
}
