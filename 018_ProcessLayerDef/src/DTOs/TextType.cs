/*
 * Wraps one text string, empty by default, as used for names.
 */
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class TextType {
        public string text = "";
        public TextType(){}
    }
}
