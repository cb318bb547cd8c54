/*
 * Finds UPnP devices on the network with SSDP and returns their description data. The caller calls
 * GetEAMsOnNetwork, which waits for SearchForDevices to finish. The search runs once from each
 * address in a list: the caller's pipe-separated string if given, otherwise the "ipAddresses"
 * setting, otherwise the host's own DNS addresses. When filtering is on, only devices whose model
 * name contains one of the "ModelNames" substrings (default "EAM|EYE") are kept. The ipList of URL
 * bases is shared across every address searched, so a device is reported only once.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using Rssdp;

namespace EAMDetectionLib
{
    /// <summary>
    /// Class consisting of EAM details/Properties 
    /// </summary>
    public class EAMDetails
    {
        /// <summary>
        /// EAM Model Name
        /// </summary>
        public string ModelName;

        /// <summary>
        /// IP Address
        /// </summary>
        public string Ip;

        /// <summary>
        /// EAM model number
        /// </summary>
        public string ModelNumber;

        /// <summary>
        /// EAM SerialNumber
        /// </summary>
        public string SerialNumber;

        /// <summary>
        /// EAM UUID
        /// </summary>
        public string UUID;

        /// <summary>
        /// EAM FriendlyName
        /// </summary>
        public string FriendlyName;

        /// <summary>
        /// EAM manufacturer
        /// </summary>
        public string Manufacturer;

        /// <summary>
        /// EAM Presentation URL
        /// </summary>
        public string PresentationURL;        
    }

    /// <summary>
    /// Main class for all EAM detection related operations.
    /// </summary>
    public class EAMDetection
    {
        /// <summary>
        /// This method is used to detect EAM devices on the network
        /// </summary>
        /// <param name="filterEAM">filter on EAM only</param>
        /// <param name="ips">specific IPs to search for</param>
        /// <returns>List of EAM Details(Properties) of the devices present on the network</returns>
        public List<EAMDetails> GetEAMsOnNetwork(bool filterEAM, string ips)
        {
            List<EAMDetails> lst = new List<EAMDetails>();
            // Task.Run followed by .Result blocks the caller until the whole search has finished.
            // Running the async method on the thread pool means its awaits do not need the
            // caller's synchronization context to resume. Any exception reaches the caller wrapped
            // in an AggregateException.
            lst = Task.Run(async () => { return await SearchForDevices(filterEAM, ips); }).Result;
            return lst;
        }

        /// <summary>
        /// This method is the core devices detection method. It makes use of C-Sharp async and await and scans for devices over the network and export their metadata
        /// </summary>
        /// <param name="filterEAM">filter on eam only</param>
        /// <param name="ipsParam">specific IPs to search for</param>
        /// <returns>List of EAM Details(Properties) of the devices present on the network</returns>
        private async Task<List<EAMDetails>> SearchForDevices(bool filterEAM, string ipsParam)
        {
            List<EAMDetails> lst = new List<EAMDetails>();
            List<string> ipList = new List<string>();

            string[] ips;
            string[] eamModels;

            try
            {
                if (String.IsNullOrEmpty(ipsParam))
                {
                    string ipconfig = ConfigurationManager.AppSettings["ipAddresses"];
                    if (ConfigurationManager.AppSettings["ipAddresses"] != null && !string.IsNullOrEmpty(ipconfig))
                    {
                        string ipConfigTemp = ConfigurationManager.AppSettings["ipAddresses"];
                        ips = ipConfigTemp.Split('|');
                    }
                    else
                    {
                        // With neither a parameter nor a setting, every address that DNS returns
                        // for this host name is searched, which can include IPv6 addresses.
                        string host = Dns.GetHostName();
                        IPAddress[] addr = Dns.GetHostByName(host).AddressList;
                        ips = (from ip in addr select ip.ToString()).ToArray();
                    }
                }
                else
                {
                    ips = ipsParam.Split('|');
                }
            }
            catch (Exception ex)
            {
                // Any exception while reading configuration falls back to the host's DNS
                // addresses. An exception thrown here is not caught and ends the method.
                string host = Dns.GetHostName();
                IPAddress[] addr = Dns.GetHostByName(host).AddressList;
                ips = (from ip in addr select ip.ToString()).ToArray();
            }

            try
            {
                // These substrings are later compared against each device's model name, ignoring
                // case. An empty or missing setting falls back to "EAM|EYE".
                string modelNames = ConfigurationManager.AppSettings["ModelNames"];
                if (ConfigurationManager.AppSettings["ModelNames"] != null && !string.IsNullOrEmpty(modelNames))
                {
                    string modelNamesTemp = ConfigurationManager.AppSettings["ModelNames"];
                    eamModels = modelNamesTemp.Split('|');
                }
                else
                {
                    string modelNamesTemp = "EAM|EYE";
                    eamModels = modelNamesTemp.Split('|');
                }
            }            
            catch(Exception ex)
            {
                string modelNamesTemp = "EAM|EYE";
                eamModels = modelNamesTemp.Split('|');
            }
            
            foreach (var ipTemp in ips)
            {
                string ip = ipTemp;
                string ipStr = ip.ToString();
                // Each search address gets its own locator, built from that address string. It is
                // disposed in the finally block below before the next address is tried.
                var deviceLocator = new SsdpDeviceLocator(ip.ToString());

                // This try has no catch, so a failing SearchAsync still disposes the locator but
                // ends the search of all remaining addresses with an exception.
                try
                {
                    var foundDevicesTemp = await deviceLocator.SearchAsync();
                    var foundDevices = foundDevicesTemp;

                    foreach (var foundDevice in foundDevices)
                    {
                        Console.WriteLine("Found " + foundDevice.Usn + " at " + foundDevice.DescriptionLocation.ToString());
                        // A device whose description cannot be read is skipped, and the remaining
                        // found devices are still processed.
                        SsdpDevice fullDevice;
                        try
                        {
                            // A device whose description cannot be fetched is skipped, and the
                            // loop continues with the next found device.
                            fullDevice = await foundDevice.GetDeviceInfo();
                        }
                        catch (Exception)
                        {
                            continue;
                        }

                        // Any exception while matching or copying fields, such as a null ModelName
                        // or PresentationUrl, is swallowed here. Only that device is dropped.
                        try
                        {

                            if (filterEAM)
                            {
                                bool isEAM = false;

                                foreach (var eamModel in eamModels)
                                {
                                    // Both sides are upper-cased, so the model name "Eam-200"
                                    // becomes "EAM-200", which contains "EAM" and matches. The
                                    // first matching substring ends the loop.
                                    if (fullDevice.ModelName.ToUpper().Contains(eamModel.ToUpper()))
                                    {
                                        isEAM = true;
                                        break;
                                    }
                                }

                                if (isEAM)
                                {
                                    var eamDevice = new EAMDetails();
                                    var rootDevice = fullDevice.ToRootDevice();
                                    // Devices are de-duplicated by the text of their root device's
                                    // URL base. A device answering from two search addresses is
                                    // added only the first time, and continue moves on to the next
                                    // found device.
                                    if (ipList.Contains(rootDevice.UrlBase.ToString()))
                                        continue;
                                    else
                                        ipList.Add(rootDevice.UrlBase.ToString());
                                    // Ip stores the whole URL base text, including the scheme and
                                    // port, not a bare IP address.
                                    eamDevice.Ip = rootDevice.UrlBase.ToString();
                                    eamDevice.ModelName = fullDevice.ModelName;
                                    eamDevice.UUID = fullDevice.Uuid;
                                    eamDevice.ModelNumber = fullDevice.ModelNumber;
                                    eamDevice.FriendlyName = fullDevice.FriendlyName;
                                    eamDevice.Manufacturer = fullDevice.Manufacturer;
                                    // PresentationURL, UUID and Manufacturer are filled only in
                                    // this filtered branch.
                                    eamDevice.PresentationURL = fullDevice.PresentationUrl.ToString();
                                    eamDevice.SerialNumber = fullDevice.SerialNumber;
                                    lst.Add(eamDevice);
                                }
                            }
                            else
                            {

                                // Without filtering, every device with a readable description is
                                // kept, with the same URL-base de-duplication. UUID, Manufacturer
                                // and PresentationURL stay null in this branch.
                                var eamDevice = new EAMDetails();
                                var rootDevice = fullDevice.ToRootDevice();
                                if (ipList.Contains(rootDevice.UrlBase.ToString()))
                                    continue;
                                else
                                    ipList.Add(rootDevice.UrlBase.ToString());
                                eamDevice.Ip = rootDevice.UrlBase.ToString();
                                eamDevice.ModelName = fullDevice.ModelName;
                                eamDevice.ModelNumber = fullDevice.ModelNumber;
                                eamDevice.FriendlyName = fullDevice.FriendlyName;
                                eamDevice.SerialNumber = fullDevice.SerialNumber;
                                lst.Add(eamDevice);
                            }
                        }
                        catch (Exception ex)
                        {

                        }
                    }
                }
                finally
                {
                    // Disposing here releases the locator whether the search finished normally or
                    // threw.
                    if (deviceLocator != null)
                        deviceLocator.Dispose();
                }
            }
            // Results come out in order of search address and then in the order devices were
            // found. An address with no responding devices adds nothing, so the list can be empty.
            return lst;
        }
    }
}
