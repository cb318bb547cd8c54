/*
 * Contract of three settable int properties and one string, techTypeName.
 */
namespace ZenroLin.TechComponentInfo
{
    public interface ITechComp
    {
        int componentID { get; set; }

        int belmemexTechClassID { get; set; }

        string techTypeName { get; set; }

        int accessRight { get; set; }
    }
}
