/*
 * Unlike the other handler delegates, this one takes no sender argument.
 */
namespace ZenroLin.Events
{
    public delegate void NameplateUpdatedEventHandler(NameplateUpdatedEventArgs e);
}
