/*
 * Sends SOAP requests through a wrapped belmemex.util.clsISOAP helper, turns the replies into
 * result strings or DataSets, and builds request XML for interface calls. setSoapValies, or the
 * setLocation and createLogFlag properties, configure the helper before getSoapRequest or
 * runSoapClsProcessInterface send anything. buildInterfaceReqXML creates a root element with one
 * "<interface>_req" child, then calls buildNode twice to attach a header element and a param
 * element to that child. getSoapRequest reports failures by returning an XML-serialized DataSet
 * instead of throwing.
 */
using System;
using System.Data;
using System.Xml;
namespace eacMangement {
    /// <summary>
    /// Wraps belmemex.util.clsISOAP. Every call goes through the single _utilSOAP instance, so address,
    /// logging and compression settings apply to all later requests.
    /// </summary>
    class clsISOAP {
        belmemex.util.clsISOAP _utilSOAP = new belmemex.util.clsISOAP("");
        public string setLocation {
            set { _utilSOAP.setLocation = value; }
        }
        public bool createLogFlag {
            get { return _utilSOAP.createLogFlag; }
            set { _utilSOAP.createLogFlag = value; }
        }
        /// <summary>
        /// Sets the web address, the logging flag and the compression flag together.
        /// </summary>
        public void setSoapValies(string soap_web_address, bool create_soap_log, bool compress_soap_calls)
        {
            _utilSOAP.setWebAddress = soap_web_address;
            _utilSOAP.createLogFlag = create_soap_log;
            _utilSOAP.setCompression = compress_soap_calls;
        }
        /// <summary>
        /// Returns "" by default. It returns "1" when DataSet conversion is requested and succeeds,
        /// but a reply that has both a Message element and a "&lt;method_name&gt;Result" element
        /// replaces that with the Result element's inner XML. error_string is only written when a
        /// Message element exists, and return_dataset only when convert_results_to_dataset is true.
        /// </summary>
        public string getSoapRequest(string ws_url, string method_name, string[] str_params, string[] str_values, ref string error_string,bool convert_results_to_dataset, ref System.Data.DataSet return_dataset)
        {
            string return_result = "";
            System.Xml.XmlDocument soap_result = new System.Xml.XmlDocument();
            System.Xml.XmlDocument return_xml = new System.Xml.XmlDocument();
            try
            {
                soap_result = _utilSOAP.WSProcess(method_name, str_params, str_values, ws_url);
                if (convert_results_to_dataset)
                {
                    string str_trans = "";
                    str_trans = _utilSOAP.soapResultsToXMLString(soap_result, "");
                    return_dataset = _utilSOAP.faultZoneXMLToDS(str_trans, method_name);
                    return_result = "1";
                }
                // The Result lookup is nested here, so a reply with no Message element never
                // yields its Result text. For example, with method_name "GetUser" it looks for
                // "GetUserResult" only after finding "Message".
                if (soap_result.GetElementsByTagName("Message").Count > 0)
                {
                    error_string = (soap_result.GetElementsByTagName("Message")[0]).InnerXml;
                    if (soap_result.GetElementsByTagName(method_name + "Result").Count > 0)
                    {
                        return_result = (soap_result.GetElementsByTagName(method_name + "Result")[0]).InnerXml;
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Builds a one-row "response" table with security "0", the exception text as
                // message and results "-1", and returns it as XML. error_string is left as it was.
                // If building the table also fails, the method returns whatever return_result
                // already held.
                System.Data.DataSet ds = new DataSet();
                System.Data.DataTable xml_dt = new DataTable("response");
                try
                {
                    xml_dt.Columns.Add("db_version");
                    xml_dt.Columns.Add("security");
                    xml_dt.Columns.Add("message");
                    xml_dt.Columns.Add("results");
                    xml_dt.AcceptChanges();
                    ds.Tables.Add(xml_dt);
                    ds.AcceptChanges();
                    System.Data.DataRow drw = ds.Tables[0].NewRow();
                    drw["db_version"] = "";
                    drw["security"] = "0";
                    drw["message"] = ex.Message;
                    drw["results"] = "-1";
                    ds.Tables[0].Rows.Add(drw);
                    ds.AcceptChanges();
                    return_result = ds.GetXml();
                }
                catch (System.Exception)
                {
                }
            }
            return return_result;
        }
        public System.Xml.XmlDocument runSoapClsProcessInterface(string interface_name, System.Xml.XmlDocument x_parameter_xml, string url, string tokens){
            System.Xml.XmlDocument return_xml = new System.Xml.XmlDocument();
            try
            {
                // x_parameter_xml is a by-value parameter of this method, so if the helper
                // replaces the document through ref, the caller's reference is not changed.
                return_xml = _utilSOAP.WSDirectProcessWithX64(interface_name, ref x_parameter_xml, url, tokens);
                return return_xml;
            }
            catch (System.Exception ex) {
                throw ex;
            }
        }
        public System.Xml.XmlDocument buildInterfaceReqXML(string root_name, string interface_name, string[] param_names, string[] param_values)
        {
            System.Xml.XmlDocument return_xml = new XmlDocument();
            // root_name is pasted straight into the markup, so it must be a valid XML element name
            // or LoadXml throws.
            return_xml.LoadXml("<?xml version=\"1.0\"?><" + root_name + "></" + root_name + ">");
            System.Xml.XmlNode root_node = return_xml.DocumentElement;
            System.Xml.XmlElement req_node = return_xml.CreateElement("", interface_name + "_req", "");
            req_node.InnerText = "";
            root_node.AppendChild(req_node);
            // Every header attribute is created with an empty value. The two arrays are paired by
            // index, so they must stay the same length.
            string[] header_attribs = {"session_id","include_non_active_rows","include_all_site0_rows","include_row_info_columns","include_lc_info_columns"};
            string[] header_atribs = { "","","","","" };
            buildNode(ref return_xml, interface_name+"_req","header", header_attribs, header_atribs);
            // param_names and param_values are paired by index, and param_values needs at least as
            // many entries as param_names.
            buildNode(ref return_xml, interface_name + "_req", "param", param_names, param_values);
            return return_xml;
        }
        /// <summary>
        /// The do-while runs before it checks the count, so incoming_attributes needs at least one
        /// entry. Appending an attribute name a second time replaces the earlier one, so only the
        /// later value is kept.
        /// </summary>
        private void buildNode(ref System.Xml.XmlDocument reference_xml_doc, string destination_node, string incoming_name, string[] incoming_attributes,string[] incoming_values)
        {
            System.Xml.XmlNode org_node = reference_xml_doc.CreateNode(XmlNodeType.Element, incoming_name, "");
            string attrib;
            string value;
            int ctr = 0;
            do
            {
                attrib = incoming_attributes.GetValue(ctr).ToString();
                value = incoming_values.GetValue(ctr).ToString();
                XmlAttribute xa = (XmlAttribute)reference_xml_doc.CreateNode(XmlNodeType.Attribute, attrib, "");
                xa.Value = value;
                org_node.Attributes.Append(xa);
                ctr++;
            } while (ctr < incoming_attributes.Length);
            ctr = 0;
            System.Xml.XmlElement new_element;
            // Only the single org_node is appended. If several elements match, each AppendChild
            // moves it, and it ends up under the last match. buildInterfaceReqXML creates exactly
            // one match.
            foreach (System.Xml.XmlNode root in reference_xml_doc.GetElementsByTagName(destination_node))
            {
                new_element = (XmlElement)reference_xml_doc.GetElementsByTagName(destination_node).Item(ctr);
                new_element.AppendChild(org_node);
                ctr++;
            }
        }
    }
}
