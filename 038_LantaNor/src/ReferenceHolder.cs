/*
 * Builds the shared PDL connection once and exposes it as the IPdL that every DAL constructor
 * copies. InitializePdo must run before any DAL is constructed, or that DAL keeps a null
 * reference.
 */
using ZenroLin;
using belmemex.util;
using LantaNor.PdL;
using belmemex.util.selection;

namespace LantaNor
{
    public static class ReferenceHolder
    {
        static PDL.belmemex.pdl.PDL pdoRef;
        public static IPdL Pdl { get; set; }

        static PdLWrapper pdlWrapper;

        public static void InitializePdo(AppMode appMode, Licensing licensing, belmemex.util.selection.Agent agent, string pdsServiceLocation, ConnectionToken connToken)
        {
            pdoRef = new PDL.belmemex.pdl.PDL();
            pdoRef.inititializePDO(appMode, licensing, agent, pdsServiceLocation, connToken);
            // Replacing Pdl does not reach DAL objects already built, since each keeps its own
            // copy of the reference.
            Pdl = new PdLWrapper(pdoRef);
        }
    }
}
