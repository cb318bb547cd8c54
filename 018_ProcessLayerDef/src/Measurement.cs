/*
 * One recorded measurement: a Guid, its time as text, a tech class and an EAM flag.
 */
using System;

namespace ProcessLayerDef
{
    public class Measurement
    {
        public Guid UUID; 
        public string Recorded;
        
        public TechClassType oTechClassType;

        public bool IsEAM;
    }
}
