/*
 * Returns fixed values for GET api/values and api/values/{id}. The POST, PUT and DELETE actions
 * accept their input and do nothing with it.
 */
using System.Collections.Generic;
using System.Net.Http;
using System.Web.Http;

namespace ProcessLayerAPI.Controllers
{
    public class ValuesController : ApiController
    {
        // GET api/values
        public IEnumerable<string> Get()
        {
            return new string[] { "value1", "value2" };
        }

        // GET api/values/5
        public string Get(int id)
        {
            // The id is ignored, so every id gets the same string.
            return "value";
        }

        // POST api/values
        public void Post([FromBody]string value)
        {
        }

        // PUT api/values/5
        public void Put(int id, [FromBody]string value)
        {
        }

        // DELETE api/values/5
        public void Delete(int id)
        {
        }
    }
}
