/*
 * Small holders pairing a description or an untyped object with an Info; SEC, in the nested
 * namespace, reuses Info from EAM.
 */
using System;

namespace EAM
{
    public class Info
    {
        public string description;
    }

    public class EAM
    {
        public Object GenericObj;
        public Info EAM_Info;
    }

    public class Task
    {
        public string description;
        public Info EAM_Info;
    }

}

namespace EAM.SEC
{
    public class SEC
    {
        public string description;
        public Info EAM_Info;
    }
}
