/*
 * Keeps the PDL object passed to its constructor in a private field.
 */
using PDL;
using PDL.belmemex.pdl;

namespace Asset
{
    public class AssetInfoGenerator
    {
        private global::PDL.belmemex.pdl.PDL Pdo;

        public AssetInfoGenerator(global::PDL.belmemex.pdl.PDL pdo)
        {
            this.Pdo = pdo;
        }
    }
}
