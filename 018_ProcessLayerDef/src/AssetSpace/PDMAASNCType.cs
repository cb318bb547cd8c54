/*
 * Plain holder for a Guid UUID, a type ID and a value class string.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class PDMAASNCType
    {
        public Guid UUID;
        public string PDMAASNCTypeID;
        public string ValueClass;

        public PDMAASNCType() { }
    }
}
