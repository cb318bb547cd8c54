/*
 * Holds a number as text, set either from a float rounded to two decimals in the current culture
 * or from a string stored unchanged.
 */
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class NumericType {
        public string numeric = "";
        public void AddNumeric(float _numeric)
        {
            numeric = string.Format("{0:0.00}",_numeric) ;
        }
        public void AddString(string _numeric)
        {
            numeric = _numeric;
        }
    }
}
