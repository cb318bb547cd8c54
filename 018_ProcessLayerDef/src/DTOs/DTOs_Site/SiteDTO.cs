/*
 * Describes one site by UUID, short name and info source; the constructor allocates a fresh name
 * and source, so neither is null on a new instance.
 */
using System.Net.Http;
using ProcessLayerDef.DTOs;

namespace ProcessLayerDef.DTOs.DTOs_Site{
    public class SiteDTO{
        public string UUID = "";
        public TextType shortName;
        public InfoSource infoSource = new InfoSource();

        public SiteDTO()
        { 
            shortName = new TextType();
            infoSource = new InfoSource();
        }

    }


}
