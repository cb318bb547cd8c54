/*
 * Holds one typed value for JSON, where only the members that are set appear, since every member
 * starts null and is ignored while null. Each constructor fills exactly one member: a bool as
 * text, a float as a percentage, a measure, or text. AddNumeric then sets number, replacing any
 * earlier one.
 */
using System.Net.Http;
using Newtonsoft.Json;
namespace ProcessLayerDef.DTOs
{
    public class ValueContent
    {

        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public TextType text = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMMeasureFZ measure = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public NumericType percentage = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public string boolean = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public NumericType number = null;
        public ValueContent(bool _boolean)
        {
            // bool.ToString gives "True" or "False", with a capital first letter.
            boolean = _boolean.ToString();
        }

        public ValueContent(float _percent)
        {
            percentage = new NumericType();
            // Rounded to two decimals in the current culture, so 0.5f is stored as "0.50".
            percentage.AddNumeric(_percent);
        }

        public ValueContent(CCOMMeasureFZ _measure)
        {
            measure = _measure;
        }

        public ValueContent(string _text)
        {
            text = new TextType();
            text.text = _text;
        }

        public ValueContent(){}

        public void AddNumeric(float _numeric)
        {
            number = new NumericType();
            number.AddNumeric(_numeric);
        }

        public void AddNumeric(string _numeric)
        {
            // A string argument is not rounded by this pattern, so "3.14159" is stored exactly as
            // given.
            string test = string.Format("{0:0.00}", _numeric);
            number = new NumericType();
            number.AddString(test); 
        }

    }
}
