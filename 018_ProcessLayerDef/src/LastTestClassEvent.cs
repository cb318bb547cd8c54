/*
 * Bundles an asset, its measurements and a status message, all null until assigned.
 */
using System.Collections.Generic;
using ProcessLayerDef;

namespace ProcessLayerDef
{
    public class LastTestClassEvent
    {
        public Asset oAsset;

        public List<Measurement> oMeasurement;

        public APIMessage oAPIMessage;
    }
}
