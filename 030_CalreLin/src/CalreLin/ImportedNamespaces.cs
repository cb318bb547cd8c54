// Namespaces the files import that hold nothing this part uses (they come from the shared utility and configuration
// libraries of other builds); declared here so that the imports resolve.
namespace Util { }
namespace belmemex.eng.clsConfig { }
