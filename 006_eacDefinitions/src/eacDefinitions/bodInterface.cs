/*
 * Builds, reads and edits one JSON business message shaped as {name: {releaseID, versionID,
 * applicationArea{sender, receiver, compressedData, creationDateTime, bODID}, dataArea{verb:
 * {...}, noun: ...}}}, where the name is split at its first upper-case letter into verb and noun.
 * The whole message lives in one string field. After construction that field usually holds a
 * serialized JSON string literal; after a setter it holds plain object JSON. Every getter and
 * setter parses that text through getJsonString and getJObject, reads or replaces one node, and
 * setters write the text back. A noun can be gzip-compressed and Base64-encoded behind a 4-byte
 * length prefix, and the parsing constructor reverses this by text search before anything else.
 * Most methods catch their own exceptions and return empty text, null or the unchanged state.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Xml;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.IO.Compression;

namespace eacDefinitions
{
    /// <summary>
    /// An instance holds one message. Name, verb and noun are fixed at construction, while the
    /// setters rewrite the stored text in place, so each getter call parses the latest text again.
    /// </summary>
    public class bodInterface
    {
        public string getInterfaceName { get { return _interfaceName; } }
        public string getNounName { get { return _noun; } }
        /// <summary>
        /// True when the instance was built with compress_noun, or when the parsed JSON carried a
        /// compressedData value of 1. In the parsing case the noun has already been decompressed in
        /// memory, while the header text still says 1.
        /// </summary>
        public bool isDataCompressed { get { return _compressedData; } }
        public string getVerbName { get { return _verb; } }
        /// <summary>
        /// Unwraps the stored text. When it is a JSON string literal, JToken.Parse yields a string
        /// value whose ToString is the raw JSON inside it. When a setter has stored object JSON,
        /// the result is that object printed again with indentation. If parsing fails, the stored
        /// text is returned unchanged.
        /// </summary>
        public string getJsonString { get { return removeJSonSafeCharacters(_jsonStringWithSafeCharacters); } }
        /// <summary>
        /// Returns the stored form as it is. After construction this is usually a quoted, escaped
        /// literal, but after any successful setter it is plain object JSON.
        /// </summary>
        public string getJsonSafeString { get { return _jsonStringWithSafeCharacters; } }

        private string _interfaceName;
        private string _verb;
        private string _noun;
        /// <summary>
        /// Set by setVerbAndNounProperties when the interface name has no verb part, and never
        /// reset. It makes the building constructor emit only {name: noun}, without the header and
        /// the dataArea wrapper.
        /// </summary>
        private bool _internal = false;
        private bool _compressedData = false;

        /// <summary>
        /// The single store of the message. Every getter parses it again and every successful
        /// setter replaces it.
        /// </summary>
        private string _jsonStringWithSafeCharacters;

        /// <summary>
        /// Parses an existing message. Decompression is done by text search on the raw input, so it
        /// runs before the text is escaped into the stored form. Name, verb and noun are then read
        /// back from the stored text.
        /// </summary>
        public bodInterface(string json_string)
        {
            _compressedData = IsNounCompressed(json_string);
            
            if (_compressedData)
            {
                
                // Takes the text between the first two double quotes, which is the root key, and
                // splits it. This call also runs setVerbAndNounProperties, so a name with no verb
                // part sets _internal here as well.
                string nounName = GetNounNameFromJSonString(json_string);
                // This is everything after the colon that follows the noun key, with all braces
                // removed, so for a compressed noun it is the quoted Base64 text. The quotes are
                // stripped on the next line.
                string compressedNoun = GetNounValFromJSonString(json_string, nounName);
                compressedNoun = compressedNoun.Replace("\"", "");
                // DecompressString is not inside a try block here, so invalid Base64 or a broken
                // gzip stream throws out of the constructor.
                string decompressedNoun = DecompressString(compressedNoun);
                // Example: with noun device and decompressed text "id":"7", the tail of the
                // message becomes "device": {"id":"7"}}}.
                json_string = ReplaceNounVal(json_string,nounName, decompressedNoun);
            }

            // An escaped quote is taken as the sign that the input is already a serialized string
            // literal; otherwise the raw JSON is serialized into one. Raw JSON whose own values
            // contain escaped quotes is therefore stored unserialized, and getJObject still reads
            // it through its fallback.
            if (json_string.Contains("\\\""))//Already SAFE String
            {
                _jsonStringWithSafeCharacters = json_string;
            }
            else
            {
                _jsonStringWithSafeCharacters = getJSonSafeCharacters(json_string);
            }
            // If no root property name can be read, the name is empty or null.
            // setVerbAndNounProperties then fails into an empty verb and noun and sets _internal.
            setInterfaceNameProperty();
            setVerbAndNounProperties(_interfaceName, ref _verb, ref _noun);
            setNounInStringTolower(ref _jsonStringWithSafeCharacters, _noun);
            
        }
        /// <summary>
        /// Scans raw text rather than parsed JSON, so it also works on a payload that would not
        /// parse while compressed. Only the first occurrence of compressedData is examined.
        /// </summary>
        private bool IsNounCompressed(string json_value)
        {
            bool value = false;
            if (json_value.Contains("compressedData"))
            {
                int start_index_value = json_value.IndexOf("compressedData");
                try
                {
                    // 15 is the length of compressedData plus one, so the key's closing quote is
                    // removed too and the text now starts at the colon.
                    json_value=json_value.Remove(0, start_index_value + 15);//+15 (compressedData)
                    start_index_value = json_value.IndexOf(",");
                    // If no comma follows the key, IndexOf returns -1, Remove throws, and the flag
                    // stays false.
                    json_value = json_value.Remove(start_index_value, json_value.Length - start_index_value);
                    // Example: "compressedData": "1", becomes : "1" and then 1. Only exactly 1
                    // counts; "true", "01" or "0" give false.
                    json_value = json_value.Replace("\"", "").Replace(":", "").Trim();
                    if (json_value == "1")
                        value = true;
                }
                catch (Exception)
                {
                }
            }
            return value;
        }

        /// <summary>
        /// Eleven string arguments bind to the overload that takes enterprise_id, because the next
        /// overload needs a bool in the eleventh place. The result has release 9.0, version 1.0,
        /// and every ID, the time and the verb empty. It gets a fresh GUID as its BOD id and no
        /// compression.
        /// </summary>
        public bodInterface(string interface_name, string noun_value) : this(interface_name, "9.0", "1.0", "", "", "", "", "", "", "", noun_value) { }

        /// <summary>
        /// Forwards with an empty enterprise_id, which leaves the enterpriseID member out of the
        /// sender block.
        /// </summary>
        public bodInterface(string interface_name, string release_id, string version_id, string sender_id, string task_id, string receiver_id, string creation_time, string bod_id, string verb_value, string noun_value, bool compress_noun = false) : this(interface_name, release_id, version_id, sender_id, task_id, receiver_id, "", creation_time, bod_id, verb_value, noun_value, compress_noun) { }

        /// <summary>
        /// Builds a new message text from parts. IDs, times and the verb are joined into the JSON
        /// as given, so they must not contain characters that break a JSON string. Only the quoted
        /// segments of the noun are escaped again, by setJSonSafePropertyValues.
        /// </summary>
        public bodInterface(string interface_name, string release_id, string version_id, string sender_id, string task_id, string receiver_id, string enterprise_id, string creation_time, string bod_id, string verb_value, string noun_value, bool compress_noun = false)
        {
            _interfaceName = interface_name;
            // Verb and noun are split from the name first, because _internal, which may be set
            // here, chooses the layout below.
            setVerbAndNounProperties(_interfaceName, ref _verb, ref _noun);
            int compressed_flag = 0;
            if (compress_noun)
            {   compressed_flag = 1;
                _compressedData = true;
                // The whole noun text as passed in is compressed into one quoted Base64 string.
                // compressed_flag writes 1 into the header, which the parsing constructor looks
                // for.
                noun_value = "\"" + CompressString(noun_value) + "\"";
            }

            // A value starting with two quotes is left as it is. Any other value that is not
            // already an object or array is wrapped in braces, so a bare member list "id": "7"
            // becomes {"id": "7"}.
            if (noun_value.StartsWith("\"\"")) { }
            else if (!noun_value.StartsWith("{") && !noun_value.StartsWith("[")) noun_value = "{" + noun_value + "}";

            // The verb is placed inside braces in the text below as it is, and is serialized with
            // the whole string.
            if (verb_value != "") { verb_value = verb_value.Trim(); }
            // Re-emits each quoted segment of the noun through Json.NET, so backslashes or control
            // characters inside it get escaped. If the noun has an unpaired quote, the noun
            // becomes empty.
            setJSonSafePropertyValues(ref noun_value);
            // An empty BOD id is replaced with a new GUID, so each built message that omits one
            // gets its own id.
            if(bod_id== "") { bod_id = System.Guid.NewGuid().ToString(); }
            if (_internal)
            {
                // Internal layout: no header and no dataArea, and this text is not serialized into
                // a string literal, unlike the other branch.
                _jsonStringWithSafeCharacters = "{\"" + interface_name + "\": " + noun_value + "}";
            }
            else
            {
                _jsonStringWithSafeCharacters = "{\"" + interface_name + "\": {\"releaseID\": \"" + release_id + "\",\"versionID\": \"" + version_id + "\",\"applicationArea\": {\"sender\": {\"logicalID\": \"" + sender_id + "\",\"taskID\": \"" + task_id + "\"";
                if (enterprise_id != "")
                {
                    _jsonStringWithSafeCharacters = _jsonStringWithSafeCharacters + ",\"enterpriseID\": \"" + enterprise_id + "\"";
                }
                // compressed_flag is written as the quoted text 0 or 1. verb_value goes inside
                // braces, so it must be empty or a member list, not a full object.
                _jsonStringWithSafeCharacters = _jsonStringWithSafeCharacters + "},\"receiver\": {\"logicalID\": \"" + receiver_id + "\"},\"compressedData\": \""+compressed_flag+"\",\"creationDateTime\": \"" + creation_time + "\",\"bODID\": \"" + bod_id + "\"},\"dataArea\": {\"" + _verb + "\": { " + verb_value + "},\"" + _noun + "\": " + noun_value + "}}}";
                // Serializes the finished JSON into a quoted string literal. This is the stored
                // form that getJObject and getJsonString unwrap.
                _jsonStringWithSafeCharacters = getJSonSafeCharacters(_jsonStringWithSafeCharacters);
                
            }
        }

      

        /// <summary>
        /// Returns a fragment, "message":{...}, not a complete object, so it must be placed inside
        /// an object, for example as the noun body. success becomes the number 1 or 0. The three
        /// texts are inserted without escaping, so quotes or backslashes in them must already be
        /// escaped.
        /// </summary>
        public static string getJSonMessageStringFormat(bool success, string message_code, string message_text, string message_details = "")
        {
            string return_val = "\"message\":{ \"success\": ";
            if (success) return_val = return_val + "1,"; else return_val = return_val + "0, ";
            return_val = return_val + "\"message_code\": \"" + message_code + "\",\"message_text\":\"" + message_text + "\", ";
            return_val = return_val + "\"message_details\": \"" + message_details + "\"} ";
            return return_val;
        }



        /// <summary>
        /// Reads _jsonStringWithSafeCharacters directly rather than the string passed in; the
        /// constructor passes that same field by reference. It replaces quoted occurrences of the
        /// noun spelled with a lower-case first letter by _noun. With an empty noun, noun_name[0]
        /// throws and the original text is put back.
        /// </summary>
        private void setNounInStringTolower(ref string string_to_set, string noun_name)
        {
            string orig_string_to_set = string_to_set;
            try
            {
                string orig_string_noun = char.ToLower(noun_name[0]) + _noun.Substring(1);
                string_to_set = _jsonStringWithSafeCharacters.Replace("\"" + orig_string_noun + "\"", "\"" + _noun + "\"");
            }
            catch (Exception)
            {
                string_to_set = orig_string_to_set;
            }
        }


        /// <summary>
        /// Serializing a string with Json.NET yields a JSON string literal: the text is wrapped in
        /// quotes and its quotes and backslashes are escaped, so {"a":1} becomes "{\"a\":1}". On
        /// failure the input is returned unchanged.
        /// </summary>
        private string getJSonSafeCharacters(string json_string)
        {
            string return_val = "";
            try
            {
                return_val = JsonConvert.SerializeObject(json_string);
            }
            catch (Exception)
            {
                return_val = json_string;
            }
            return return_val;
        }
        /// <summary>
        /// Pairs double quotes strictly in order, treats the text between each pair as a string
        /// value, and re-emits each one as a properly escaped JSON literal. The text outside
        /// quotes, such as braces, colons and numbers, is kept as it is.
        /// </summary>
        private void setJSonSafePropertyValues(ref string json_string)
        {
            char char_to_find = '\"';
            int count_val;
            List<quotedArray> quote_array_list = new List<quotedArray>();
            int quote_index = 0;
            int next_quote_index = 0;
            string working_string;
            string data_val = "";
            try
            {
                working_string = json_string.Trim();
                count_val = working_string.Length;
                if (count_val > 0)
                {
                    do
                    {
                        // The search starts one past the previous closing quote. On the first pass
                        // next_quote_index is 0, so a quote at position 0 is never taken as an
                        // opening quote. The loop ends when IndexOf finds no more quotes and
                        // returns -1.
                        quote_index = working_string.IndexOf(char_to_find, next_quote_index + 1);
                        if (quote_index > 0)
                        {
                            // If the quote count is odd, this search returns -1 and Substring gets
                            // a negative length. The catch then empties the value. Text that
                            // already contains escaped quotes is split into different pairs than
                            // its JSON structure has.
                            next_quote_index = working_string.IndexOf(char_to_find, quote_index + 1);
                            data_val = working_string.Substring(quote_index + 1, next_quote_index - quote_index-1);
                            quotedArray quotedArray = new quotedArray();
                            quotedArray.val = data_val;
                            quotedArray.start_index = quote_index;
                            quotedArray.end_index = next_quote_index;
                            quote_array_list.Add(quotedArray);
                        }
                    } while (quote_index > 0);
                    // Example: {"a":"x"} has quotes at 1, 3, 5 and 7, giving segments a (1 to 3)
                    // and x (5 to 7). Replacing from the last segment back keeps the recorded
                    // positions of earlier segments valid, even when escaping makes a later
                    // segment longer.
                    for (int i = quote_array_list.Count - 1; i >= 0; i--)
                    {
                        quotedArray quotedArray = quote_array_list[i];
                        string temp_data_val = JsonConvert.SerializeObject(quotedArray.val);
                        temp_data_val = JsonConvert.ToString(quotedArray.val);
                        // Removes the segment including both its quotes, then inserts the literal,
                        // which brings its own quotes.
                        working_string = working_string.Remove(quotedArray.start_index, quotedArray.end_index - quotedArray.start_index + 1).Insert(quotedArray.start_index, temp_data_val);
                    }
                    // Assigned only when the trimmed input is not empty; empty or all-space input
                    // is left as it was.
                    json_string = working_string;

                }
            }
            catch (Exception)
            {   json_string = "";

            }
        }
        /// <summary>
        /// Turns the stored form back into readable JSON. A string literal becomes its inner text,
        /// and an object becomes indented JSON.
        /// </summary>
        private string removeJSonSafeCharacters(string json_string)
        {
            string return_val = "";
            try
            {
                JToken token = JToken.Parse(json_string);

                return_val = token.ToString();
            }
            catch (Exception)
            {
                return_val = json_string;
            }
            return return_val;


        }

        /// <summary>
        /// Accepts either stored form. It first tries to read the text as a JSON string literal and
        /// unwrap it. If that fails because the text is an object, it parses the text directly. It
        /// returns null on any parse failure, or when the JSON is not an object, which makes a
        /// caller's indexing throw into that caller's own catch.
        /// </summary>
        public JObject getJObject(string json_value)
        {
            JObject newObject;
            try
            {
                string value = json_value;
                try
                {
                    value = JsonConvert.DeserializeObject<string>(value);
                }
                catch (Exception)
                {
                    value = json_value;
                }
                var reader = new JsonTextReader(new StringReader(value))
                {
                    DateParseHandling = DateParseHandling.None
                };                
                newObject = JObject.Load(reader);
            }
            catch (Exception)
            {
                newObject = null;
            }
            return newObject;
        }
        /// <summary>
        /// getReleaseID returns the current release ID
        /// </summary>
        /// <returns></returns>
        public string getReleaseID()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // A missing releaseID casts to null and is turned into empty text. A missing
                // interface object makes the indexer return null and the next index throw, which
                // also gives empty text. The internal layout has no header, so every header getter
                // returns empty text for it.
                return_val = (string)jObject[_interfaceName]["releaseID"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// setReleaseID sets the release id for the json currently in the class
        /// </summary>
        /// <param name="value"></param>
        public void setReleaseID(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                jObject[_interfaceName]["releaseID"] = value;
                // Stores compact object JSON, not the escaped literal form, so getJsonSafeString
                // returns that object JSON from now on. A missing releaseID key is added; a
                // missing interface object makes the assignment throw, and the text stays as it
                // was.
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// getVersionID returns the current version ID
        /// </summary>
        /// <returns></returns>
        public string getVersionID()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                return_val = (string)jObject[_interfaceName]["versionID"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// setVersionID sets the version id for the json currently in the class
        /// </summary>
        /// <param name="value"></param>
        public void setVersionID(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                jObject[_interfaceName]["versionID"] = value;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// getSenderID returns the Sender ID (sender>logicalID
        /// </summary>
        /// <returns></returns>
        public string getSenderID()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // Each level, applicationArea, sender and logicalID, must exist. A missing level
                // returns empty text.
                return_val = (string)jObject[_interfaceName]["applicationArea"]["sender"]["logicalID"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// setSenderID sets the sender logical Id (sender->logicalID)
        /// </summary>
        /// <param name="value"></param>
        public void setSenderID(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                // If applicationArea or sender is missing, the assignment throws and nothing
                // changes. A missing logicalID alone is added inside the existing sender.
                jObject[_interfaceName]["applicationArea"]["sender"]["logicalID"] = value;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// getTaskID returns the Sender TaskID (Sender->taskID)
        /// </summary>
        /// <returns></returns>
        public string getTaskID()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                return_val = (string)jObject[_interfaceName]["applicationArea"]["sender"]["taskID"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// setTaskID sets the Sender Task ID (Sender->taskID)
        /// </summary>
        /// <param name="value"></param>
        public void setTaskID(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                jObject[_interfaceName]["applicationArea"]["sender"]["taskID"] = value;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// getReceiverID gets the receiver Logical Id (Receiver->logical_id)
        /// </summary>
        /// <returns></returns>
        public string getReceiverID()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                return_val = (string)jObject[_interfaceName]["applicationArea"]["receiver"]["logicalID"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// setReceiverID sets the logical ID (Receiver-> logicalID)
        /// </summary>
        /// <param name="value"></param>
        public void setReceiverID(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                jObject[_interfaceName]["applicationArea"]["receiver"]["logicalID"] = value;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// getCreationTime gets the Creation Time (Creation Date Time)
        /// </summary>
        /// <returns></returns>
        public string getCreationTime()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // Unlike the sender and receiver values, creationDateTime sits directly in
                // applicationArea.
                return_val = (string)jObject[_interfaceName]["applicationArea"]["creationDateTime"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// setCreationTime sets the Creation Time (Creation Date Time)
        /// </summary>
        /// <param name="value"></param>
        public void setCreationTime(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                jObject[_interfaceName]["applicationArea"]["creationDateTime"] = value;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// getBodID returns the related BOD ID
        /// </summary>
        /// <returns></returns>
        public string getBodID()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // This is the id the building constructor fills with a new GUID when none was
                // given.
                return_val = (string)jObject[_interfaceName]["applicationArea"]["bODID"];
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// sets the related BODID
        /// </summary>
        /// <param name="value"></param>
        public void setBodID(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                jObject[_interfaceName]["applicationArea"]["bODID"] = value;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// gets the current verbal content (e.g. Get, Sync)
        /// </summary>
        /// <returns></returns>
        public string getVerbVal()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // ToString on the verb object gives indented JSON. A missing verb makes ToString
                // throw on null, which gives empty text.
                return_val = jObject[_interfaceName]["dataArea"][_verb].ToString();
                if (return_val == null)
                {
                    return_val = "";
                }

            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// sets the verbal content (e.g. get, sync)
        /// </summary>
        /// <param name="value"></param>
        public void setVerbVal(string value)
        {
            try
            {
                JObject jObject = getJObject(getJsonString);
                // The value must be object JSON, or an object wrapped in a string literal.
                // Anything else makes getJObject return null, and the verb is then set to JSON
                // null.
                JObject jValue = getJObject(value);
                jObject[_interfaceName]["dataArea"][_verb] = jValue;
                _jsonStringWithSafeCharacters = jObject.ToString(Newtonsoft.Json.Formatting.None);
            }
            catch (Exception) { }
        }
        /// <summary>
        /// gets the noun contents
        /// </summary>
        /// <returns></returns>
        public string getNounVal()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                JToken token = jObject[_interfaceName]["dataArea"][_noun];
                // For an object noun this is indented JSON. For a string noun, such as a
                // compressed Base64 value, it is the bare text without quotes.
                return_val = token.ToString();
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// Reads the noun's message member, as written by getJSonMessageStringFormat, into Message
        /// and copies its four fields out. Any failure, including a missing noun or message, resets
        /// the outputs to 0 and empty text.
        /// </summary>
        public void getNounMessage(ref int message_success, ref string message_code, ref string message_text, ref string message_details)
        {
            Message returnclass = new Message();
            try
            {
                JObject jObject = getJObject(getJsonString);
                JToken token = jObject[_interfaceName]["dataArea"][_noun]["message"];
                returnclass = (Message)Newtonsoft.Json.JsonConvert.DeserializeObject(token.ToString(), returnclass.GetType());
                if (returnclass == null)
                {
                    message_success = 0;
                    message_code = "";
                    message_text = "";
                    message_details = "";
                }
                else
                {
                    message_success = returnclass.success;
                    message_code = returnclass.message_code;
                    message_text = returnclass.message_text;
                    message_details = returnclass.message_details;
                }                
            }
            catch (Exception)
            {
                message_success = 0;
                message_code = "";
                message_text = "";
                message_details = "";
            }
        }

        public string getNounMessage()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // Returns the message object as indented JSON, or empty text when the noun or its
                // message member is missing.
                JToken token = jObject[_interfaceName]["dataArea"][_noun]["message"];
                return_val = token.ToString();
                if (return_val == null)
                {
                    return_val = "";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// gets the noun contents but includes the name (e.g. '{ "CreateDevSecOrgSystem": {...}}')
        /// </summary>
        /// <returns></returns>
        public string getNounValIncludeName()
        {
            string return_val = "";
            try
            {
                JObject jObject = getJObject(getJsonString);
                // Example: with noun device holding {"id":"7"}, the result is { "device": followed
                // by that object printed with indentation and a closing brace. A missing noun
                // makes token.ToString throw, which gives empty text.
                JToken token = jObject[_interfaceName]["dataArea"][_noun];
                if (return_val == null)
                {
                    return_val = "";
                }
                else
                {
                    return_val = "{ \"" + _noun + "\": " + token.ToString() + " }";
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// gets the noun contents as an object of type based on content.
        /// </summary>
        /// <returns></returns>
        public object getNounValAsType()
        {
            object return_val;
            try
            {
                JObject jObject = getJObject(getJsonString);
                JToken token = jObject[_interfaceName]["dataArea"][_noun];
                // Without a target type, Json.NET returns a JObject for an object noun, a JArray
                // for an array, or a plain value. A string noun is passed without its quotes, so
                // it only deserializes if its text is itself valid JSON; otherwise the result is
                // null.
                return_val = JsonConvert.DeserializeObject(token.ToString());
            }
            catch (Exception)
            {
                return_val = null;
            }
            return return_val;


        }

        /// <summary>
        /// gets the noun contents as an object of type based on intended class type.
        /// </summary>
        /// <returns></returns>
        public object getNounValAsType(Type intendedType)
        {
            object return_val;
            try
            {
                JObject jObject = getJObject(getJsonString);
                JToken token = jObject[_interfaceName]["dataArea"][_noun];
                // A noun that does not fit intendedType, or a missing noun, gives null.
                return_val = JsonConvert.DeserializeObject(token.ToString(),intendedType);
            }
            catch (Exception)
            {
                return_val = null;
            }
            return return_val;
        }
        /// <summary>
        /// gets the value for the matching key (property) 
        /// </summary>
        /// <param name="search_property_name"></param>
        /// <returns></returns>
        public string getPropertyValue(string search_property_name, bool decode_binary_sring = false)
        {           
            // Returns the first property whose name matches, ignoring case, in depth-first
            // document order, starting with the root's own key. With decode_binary_sring set, the
            // found value is read as Base64 of UTF-16 text; if that decoding fails, the plain
            // value is kept.
            string return_val = "";
            bool bSearchMatchFound = false;
            string property_path = "";
            try
            {
                string value = getJsonSafeString;
                try
                {
                    // Unwraps the stored literal. If the stored text is object JSON, this throws,
                    // and the fallback reads the text through getJsonString instead.
                    value = JsonConvert.DeserializeObject<string>(value);
                }
                catch (Exception)
                {   value = getJsonString;
                }
                var reader = new JsonTextReader(new StringReader(value))
                {
                    DateParseHandling = DateParseHandling.None
                };
                JObject jObject = JObject.Load(reader);
                // The root normally has one property, the interface name, so a match on it returns
                // the whole message body.
                foreach (JToken child in jObject.Children())
                {
                    if (child.Type == JTokenType.Property)
                    {
                        if (((JProperty)child).Name.ToLower() == search_property_name.ToLower())
                        {
                            bSearchMatchFound = true;
                            property_path = child.Path;
                            break;
                        }
                        // Searches the whole subtree of this root property before the outer loop
                        // checks bSearchMatchFound.
                        getChildPropertyValue(child, search_property_name, ref bSearchMatchFound, ref property_path);
                    }
                    if (bSearchMatchFound)
                    {
                        // For a string value this is the bare text; for an object or array it is
                        // indented JSON.
                        return_val = jObject.SelectToken(property_path).ToString();
                        if (decode_binary_sring)
                        {
                            decodeUnicodeBinaryString(jObject.SelectToken(property_path).ToString(),ref return_val);
                        }
                        break;
                    }
                }
            }
            catch (Exception)
            {
                return_val = "";
            }
            return return_val;
        }
        /// <summary>
        /// Compares the text after the last dot of each token's Path. Tokens inside arrays have
        /// paths ending in an index, such as b[0], which never equal a plain name. Once
        /// property_found is set, every pending call returns without searching further, so the
        /// first hit wins.
        /// </summary>
        private void getChildPropertyValue(JToken child, string search_property_name, ref bool property_found, ref string property_path)
        {
            try
            {
                if (!property_found)
                {
                    foreach (JToken grandchild in child.Children())
                    {
                        string[] path_split = grandchild.Path.Split('.');
                        if (path_split[path_split.Length - 1].ToLower() == search_property_name.ToLower())
                        {
                            property_found = true;
                            property_path = grandchild.Path;
                            break;
                        }
                        getChildPropertyValue(grandchild, search_property_name, ref property_found, ref property_path);
                    }
                }
            }
            catch (Exception) { }
        }
        /// <summary>
        /// Collects every match and appends [path, value] pairs to the caller's list without
        /// clearing it. A matching property is not searched inside, so a match nested within
        /// another match is not listed. If an error occurs, the pairs added before it remain.
        /// </summary>
        public void getPropertyValueList(string search_property_name,ref List<List<string>> return_val, bool decode_binary_sring = false)
        {
            List<string> return_val_path = new List<string>();
            try
            {
                JObject jObject = getJObject(getJsonString);
  
                foreach (JToken child in jObject.Children())
                {
                    if (child.Type == JTokenType.Property)
                    {
                        if (((JProperty)child).Name.ToLower() == search_property_name.ToLower())
                        {
                            return_val_path.Add(child.Path);
                            
                        }
                        else
                        {
                            getChildPropertyValue(child, search_property_name, ref return_val_path);
                        }
                    }
                    
                }
                foreach(string path in return_val_path)
                {
                    List<string> io_list = new List<string>();
                    io_list.Add(path);
                    string io_val = jObject.SelectToken(path).ToString();
                    if (decode_binary_sring)
                    {
                        decodeUnicodeBinaryString(jObject.SelectToken(path).ToString(), ref io_val);
                    }
                    // Example: searching id in {"syncDevice":{"dataArea":{"device":{"id":"7"}}}}
                    // adds ["syncDevice.dataArea.device.id", "7"].
                    io_list.Add(io_val);
                    return_val.Add(io_list);
                }
            }
            catch (Exception)
            {
                

            }
            
        }
        /// <summary>
        /// Unlike the private bool overload, this keeps searching after a hit and only skips the
        /// inside of the matched token. Each level has its own catch, so an error stops only the
        /// branch where it occurs.
        /// </summary>
        public void getChildPropertyValue(JToken child, string search_property_name, ref List<string> property_path_list)
        {
            try
            {
                foreach (JToken grandchild in child.Children())
                {
                    string[] path_split = grandchild.Path.Split('.');
                    if (path_split[path_split.Length - 1].ToLower() == search_property_name.ToLower())
                    {
                        property_path_list.Add(grandchild.Path);
                    }
                    else
                    {
                        getChildPropertyValue(grandchild, search_property_name, ref property_path_list);
                    }
                }
            }
            catch (Exception) { }
        }
        /// <summary>
        /// Decodes Base64 to bytes and reads them as UTF-16 little-endian through Encoding.Unicode.
        /// On invalid Base64 the output is the input unchanged, and the method returns false.
        /// </summary>
        private bool decodeUnicodeBinaryString(string binary_string, ref string decoded_string)
        {
            bool bSuccess = false;
            try
            {
                string stBinaryString = binary_string;
                
                byte[] toDecodeByte = System.Convert.FromBase64String(stBinaryString);
                decoded_string = System.Text.Encoding.Unicode.GetString(toDecodeByte);
                bSuccess = true;
            }
            catch (Exception)
            {
                decoded_string = binary_string;
            }
            return bSuccess;
        }

        /// <summary>
        /// sets the noun contents 
        /// </summary>
        /// <param name="value"></param>
        public void setNounVal(string value)
        {
            try
            {
                // The noun must be a JSON object, or an object wrapped in a string literal. An
                // array or a string makes getJObject return null, and the noun becomes JSON null.
                // Unlike the header setters, the result is stored with indentation.
                JObject jObject = getJObject(getJsonString);
                JObject jValue = getJObject(value);
                jObject[_interfaceName]["dataArea"][_noun] = jValue;
                _jsonStringWithSafeCharacters = jObject.ToString();
            }
            catch (Exception) { }
        }


        private void setInterfaceNameProperty()
        {
            try
            {
                JObject json_object = getJObject(getJsonString);
                // Takes only the first root key. On an empty root object the loop does not run and
                // the field keeps its current value, which is null during construction.
                foreach (KeyValuePair<string, JToken> element in json_object)
                {
                    _interfaceName = element.Key;
                    break;
                }
            }
            catch (Exception)
            {
                _interfaceName = "";
            }
        }
        /// <summary>
        /// Example: syncDevice has its first upper-case letter at 4, so verb is sync and noun is
        /// Device, which becomes device. SyncDevice splits at 0, giving an empty verb and the noun
        /// syncDevice. A name with no upper-case letter also gives an empty verb and the whole name
        /// as noun. An empty name makes noun_chars[0] throw, so both are empty. Each empty verb
        /// sets _internal on the instance, even when the results go to local variables.
        /// </summary>
        private void setVerbAndNounProperties(string interfaceName, ref string verb, ref string noun)
        {
            int index = 0;
            int count_val = 0;
            try
            {
                foreach (char item in interfaceName)
                {
                    if (char.IsUpper(item))
                    {
                        index = count_val;
                        break;
                    }
                    count_val++;
                }
                int right_count = interfaceName.Length - index;
                verb = interfaceName.Substring(0, index);
                noun = interfaceName.Substring(index, right_count);
                char[] noun_chars = noun.ToCharArray();
                noun_chars[0] = char.ToLower(noun_chars[0]);
                noun = new string(noun_chars);

            }
            catch (Exception)
            {
                verb = "";
                noun = "";
            }
            if (verb == "")
            {
                _internal = true;
            }
        }
        /// <summary>
        /// Returns the noun from the text between the first and second double quote. With fewer
        /// than two quotes, the second IndexOf gives -1, Remove throws, and the result is empty.
        /// </summary>
        private string GetNounNameFromJSonString(string json_string)
        {
            string working_string = json_string;
            int index_val;
            string verb_return_val = "";
            string noun_return_val = "";
            try
            {                
                index_val = working_string.IndexOf("\"");                
                working_string = working_string.Remove(0, index_val + 1);
                index_val = working_string.IndexOf("\"");
                working_string = working_string.Remove(index_val, working_string.Length-index_val);
                setVerbAndNounProperties(working_string, ref verb_return_val, ref noun_return_val);
            }
            catch (Exception)
            {
                working_string = "";
            }           
            return noun_return_val;
        }
        /// <summary>
        /// Uses the first occurrence of the noun name anywhere in the text, so that name must not
        /// appear earlier, for instance inside an ID value. A missing noun gives empty text.
        /// </summary>
        private string GetNounValFromJSonString(string json_string, string noun_name)
        {
            string return_val = "";
            int index_val;
            string working_string = json_string;

            if (working_string.Contains(noun_name))
            {
                try
                {
                    index_val = working_string.IndexOf(noun_name);
                    working_string = working_string.Remove(0, index_val + noun_name.Length);
                    index_val = working_string.IndexOf(":");
                    working_string = working_string.Remove(0,index_val + 1).Trim();
                    // All braces are removed, including any braces inside the value, which is
                    // enough for a Base64 string because it contains none.
                    return_val = working_string.Replace("{", "").Replace("}", "");                    
                }
                catch (Exception)
                {}
            }
            return return_val;
        }
        private string ReplaceNounVal(string json_string, string noun_name, string new_noun_value)
        {
            string return_val = json_string;           
            string replace_val = "";
            string first_part = "";

            

            if (return_val.Contains(noun_name))
            {
                try
                {
                    int index_val = return_val.IndexOf(noun_name);
                    // Rebuilds the noun key with its closing quote and a colon, so the result
                    // reads "device": followed by the new value.
                    first_part = return_val.Substring(0, index_val + noun_name.Length) + "\": ";
                    return_val = return_val.Remove(0, index_val + noun_name.Length);
                    index_val = return_val.IndexOf(":");
                    replace_val = return_val.Remove(0, index_val + 1).Trim();
                    replace_val = replace_val.Replace("{", "").Replace("}", "");
                    if (!new_noun_value.Trim().StartsWith("{") && (new_noun_value.Contains(",") || new_noun_value.Contains(":"))) //if it contains a comma or a colon, it has to be an object not a string so re-wrap it in brackets
                    {
                        new_noun_value = "{" + new_noun_value + "}";
                    }
                    // Everything after the noun is dropped and exactly three closing braces are
                    // appended, for dataArea, the interface body and the root. The noun must
                    // therefore be the last member of dataArea, as the building constructor writes
                    // it.
                    return_val = first_part + new_noun_value + "}}}";

                }
                catch (Exception) { }
            }
            return return_val;
        }



        /// <summary>
        /// Compresses a noun object inside raw message JSON and returns the result as a serialized
        /// string literal. The compressedData flag in the header is not changed. If the noun name
        /// is absent, the input is returned unchanged.
        /// </summary>
        public string CompressNounVal(string json_value, string noun_name)
        {
            string return_val = json_value;
            string replace_val = "";
            string first_part = "";
            string compressed_part = "";



            if (return_val.Contains(noun_name))
            {
                try
                {
                    int index_val = return_val.IndexOf(noun_name);
                    first_part = return_val.Substring(0, index_val + noun_name.Length) + "\": { \"";
                    return_val = return_val.Remove(0, index_val + noun_name.Length);
                    index_val = return_val.IndexOf("{");
                    replace_val = return_val.Remove(0, index_val + 1).Trim();
                    // The input must end with exactly four closing braces after the noun's
                    // content: the noun object's own brace, dataArea, the interface body and the
                    // root. Each step removes one closing brace and trims the whitespace before
                    // it. Example: "id": "7"}}}} becomes "id": "7", which is then compressed.
                    replace_val = replace_val.Remove(replace_val.Length-1, 1).Trim();
                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    compressed_part = CompressString(replace_val);
                    // The compressed text is written as { "<Base64>"} after the noun key, followed
                    // by the three outer closing braces.
                    return_val = first_part + compressed_part + "\"}}}}";
                    try
                    {
                        return_val = JsonConvert.SerializeObject(return_val);
                    }
                    catch (Exception)
                    {
                        return_val = json_value;
                    }
                }
                catch (Exception) { }
            }
            return return_val;
        }


        /// <summary>
        /// The reverse of CompressNounVal on raw JSON. It strips the same four closing braces,
        /// removes every quote from the Base64 text, decompresses it, and rebuilds {
        /// &lt;text&gt;}}}}. The result is not serialized into a literal.
        /// </summary>
        public string DecompressNounVal(string json_value, string noun_name)
        {
            string return_val = json_value;
            string replace_val = "";
            string first_part = "";
            string decompressed_part = "";


            if (return_val.Contains(noun_name))
            {
                try
                {
                    int index_val = return_val.IndexOf(noun_name);
                    first_part = return_val.Substring(0, index_val + noun_name.Length) + "\": { ";
                    return_val = return_val.Remove(0, index_val + noun_name.Length);
                    index_val = return_val.IndexOf("{");
                    replace_val = return_val.Remove(0, index_val + 1);

                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    replace_val = replace_val.Remove(replace_val.Length - 1, 1).Trim();
                    replace_val = replace_val.Replace("\"","");
                    decompressed_part = DecompressString(replace_val);
                    return_val = first_part + decompressed_part + "}}}}";
                }
                catch (Exception) { }
            }
            return return_val;
        }

        /// <summary>
        /// Output layout: a 4-byte length of the original UTF-8 bytes in the machine's byte order,
        /// then the gzip bytes, all Base64-encoded. leaveOpen keeps the MemoryStream usable after
        /// the GZipStream is disposed, and disposing it first writes the end of the gzip stream, so
        /// the bytes are read only afterwards.
        /// </summary>
        private string CompressString(string text)
{
    byte[] buffer = System.Text.Encoding.UTF8.GetBytes(text);
    MemoryStream ms = new MemoryStream();
    using (GZipStream zip = new GZipStream(ms, CompressionMode.Compress, true))
    {
        zip.Write(buffer, 0, buffer.Length);
    }

    ms.Position = 0;
    

    byte[] compressed = new byte[ms.Length];
    ms.Read(compressed, 0, compressed.Length);

    byte[] gzBuffer = new byte[compressed.Length + 4];
    System.Buffer.BlockCopy(compressed, 0, gzBuffer, 4, compressed.Length);
    // The length counts UTF-8 bytes, not characters: a two-byte character such as é adds 2.
    // DecompressString uses this count as its limit.
    System.Buffer.BlockCopy(System.BitConverter.GetBytes(buffer.Length), 0, gzBuffer, 0, 4);
    return Convert.ToBase64String(gzBuffer);
}
        
        /// <summary>
        /// Reverses CompressString. Fewer than 4 decoded bytes make BitConverter.ToInt32 throw, and
        /// a negative length throws InvalidDataException. Reading stops once the stored length is
        /// reached, so extra data is ignored, while a gzip stream shorter than the length gives
        /// shorter text.
        /// </summary>
        private string DecompressString(string compressedText)
        {
    byte[] gzBuffer = Convert.FromBase64String(compressedText);
    using (MemoryStream ms = new MemoryStream())
    {
        int msgLength = BitConverter.ToInt32(gzBuffer, 0);
        if (msgLength < 0)
        {
            throw new InvalidDataException("Invalid compressed data length.");
        }
        ms.Write(gzBuffer, 4, gzBuffer.Length - 4);

        ms.Position = 0;
        using (MemoryStream output = new MemoryStream())
        {
            using (GZipStream zip = new GZipStream(ms, CompressionMode.Decompress))
            {
                byte[] chunk = new byte[4096];
                int bytes_read;
                // Each read is capped at the smaller of the chunk size and the bytes still
                // missing. For example, a length of 5000 reads 4096 bytes and then 904.
                while (output.Length < msgLength && (bytes_read = zip.Read(chunk, 0, (int)Math.Min(chunk.Length, msgLength - output.Length))) > 0)
                {
                    output.Write(chunk, 0, bytes_read);
                }
            }

            byte[] buffer = output.ToArray();
            return System.Text.Encoding.UTF8.GetString(buffer);
        }
    }
}

        /// <summary>
        /// Records one quoted segment for setJSonSafePropertyValues: its text without quotes, and
        /// the positions of its opening and closing quote in the working string.
        /// </summary>
        private class quotedArray
        {
            public string val;
            public int start_index;
            public int end_index;
        }

    }
}
