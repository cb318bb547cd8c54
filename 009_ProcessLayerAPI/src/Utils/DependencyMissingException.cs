using System;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// A library the token validator needs could not be loaded - a DLL is missing
    /// from bin, or the version on disk does not match the binding redirects in
    /// Web.config.
    /// </summary>
    public class DependencyMissingException : Exception
    {
        /// <summary>
        /// Always wraps the load failure that was found, so the missing assembly's details stay
        /// reachable.
        /// </summary>
        public DependencyMissingException(string message, Exception inner) : base(message, inner) { }
    }
}
