/*
 * Holds request parameters: a list of entities and a map of filters sorted by key, each omitted
 * from the JSON only when null.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class Param{
        #region " - filters -"
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<Entity> entities = new List<Entity>();

        /// <summary>
        /// Keys stay sorted; calling Add with an existing key throws, while the indexer overwrites
        /// the value.
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]

        public SortedList<string,string> filters = new SortedList<string,string>();
        
        public void addEntity (Entity entity)
        {
            entities.Add(entity);
        }
        
        #endregion

    }
}
