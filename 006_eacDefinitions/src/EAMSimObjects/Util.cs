// The EAM simulator's API files import namespace Util but use none of its members; it is declared here so that they compile.
namespace Util
{
}
