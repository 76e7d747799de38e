namespace TelviRex.Services.DeviceRegistry {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    using System.ComponentModel;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="DeviceRegistry", Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public class DeviceRegistry : RenvetecProxyBase {
        private System.Threading.SendOrPostCallback SysCfgSetOperationCompleted;
        private System.Threading.SendOrPostCallback SysCfgSetMultiOperationCompleted;
        private System.Threading.SendOrPostCallback SysCfgGetOperationCompleted;
        private System.Threading.SendOrPostCallback SysCfgFilteredGetOperationCompleted;
        private System.Threading.SendOrPostCallback SysCfgGetMultiOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteDeviceAttributeOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteDeviceServiceAttributeOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceAttributesOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceAttributeValueOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceServiceAttributeValueOperationCompleted;
        private System.Threading.SendOrPostCallback GetDevicesByAttrNameOperationCompleted;
        private System.Threading.SendOrPostCallback GetDevicesByAttrValueOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceServiceInfoOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceServiceTypeOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceTypeServiceTypesOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeviceStateOperationCompleted;
        private System.Threading.SendOrPostCallback GetDevicesOperationCompleted;
        private System.Threading.SendOrPostCallback SetDeviceAttributeOperationCompleted;
        private System.Threading.SendOrPostCallback SetDeviceAttributeValueOperationCompleted;
        private System.Threading.SendOrPostCallback SetDeviceServiceAttributeOperationCompleted;
        private System.Threading.SendOrPostCallback SetDeviceServiceAttributeValueOperationCompleted;
        private System.Threading.SendOrPostCallback DeviceAliveOperationCompleted;
        private System.Threading.SendOrPostCallback DeviceAlive2OperationCompleted;
        private System.Threading.SendOrPostCallback DeviceByeByeOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteDeviceOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteDevicesOperationCompleted;
        private System.Threading.SendOrPostCallback GetKeyRegWinStateOperationCompleted;
        private System.Threading.SendOrPostCallback SetKeyRegWinStateOperationCompleted;
        private System.Threading.SendOrPostCallback GetKeyOperationCompleted;
        private System.Threading.SendOrPostCallback GetKeysOperationCompleted;
        private System.Threading.SendOrPostCallback SetKeysOperationCompleted;
        private System.Threading.SendOrPostCallback GetMaxNonAcceptedKeysOperationCompleted;
        private System.Threading.SendOrPostCallback SetMaxNonAcceptedKeysOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteKeyOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteKeysOperationCompleted;
        private System.Threading.SendOrPostCallback GetPageOperationCompleted;
        private System.Threading.SendOrPostCallback GetDstOffsetOperationCompleted;
        private System.Threading.SendOrPostCallback GetTimeZonesOperationCompleted;
        private System.Threading.SendOrPostCallback SetTimeOperationCompleted;

        public System.Collections.Hashtable udnTable;
        public System.Collections.Hashtable friendlyNameTable;
        public System.Collections.Hashtable camNumberTable;

        public readonly String cameraDevice = "Camera";
        public readonly String UCN = "uuid:30def22f-6bf5-4fac-81be-dd9b13fa1f35";
        public readonly String deviceElement = "device";							  // Device Elements Strings
        public readonly String controlURLElement = "controlURL";
        public readonly String itemElement = "item";
        public readonly String stateElement = "state";
        public readonly String typeElement = "type";
        public readonly String attrsElement = "attrs";
        public readonly String udnUpperCaseElement = "UDN";
        public readonly String udnLowerCaseElement = "udn";
        public readonly String channelNumberElement = "channelNumber";
        public readonly String cameraNumberElement = "CameraNumber";
        public readonly String sysFriendlyNameElement = "SYS_UpnpFriendlyName";
        public readonly String friendlyNameElement = "friendlyName";
        public readonly String seqNumElement = "stateDeltaSeqNum";
        public readonly String deviceDescriptionElement = "SYS_UpnpDevDescUrl";
        public readonly String deviceUrnPrefix = "urn:schemas-dranetia-com:device:";
        public readonly String deviceUrnPostfix = ":1";

        public evHeader myHeader;
        public readonly String[] devices =  new String[]{"Camera", "Encoder", "Alarm", "AlarmArray", "Relay", "RelayArray",
																"Transcoder", "Decoder", "Monitor", "NetworkVideoRecorder", "VCD"};
        private bool isConnected = true;

        private enum QueryFlags {
            QF_GET_DB_IDS = 1,
            QF_GET_TYPES = 2,
            QF_GET_STATES = 4,
            QF_ROOT_ONLY = 8,
            QF_ALL_ATTRS = 16,
            QF_ALL_SVC_INFO = 32,
            QF_GET_EXPIRE_TIMES = 64
        }
        private enum State {
            DM_US_NONE = 0,
            DM_US_INIT_SYNC = 1,
            DM_US_ONLINE = 2,
            DM_US_OFFLINE = 3,
            DM_US_OUT_OF_SYNC = 4,
            DM_US_INVALID = 5
        }

        public DeviceRegistry(String hostName, int port, uint channelNumber)
            : base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName() {
            return "DeviceRegistry";
        }

        public bool IsConnected { get { return isConnected; } }

        public DeviceRegistry(String smIpAddress)
            : this(smIpAddress, 60001, 1) {
            try {
                udnTable = new System.Collections.Hashtable(32);
                friendlyNameTable = new System.Collections.Hashtable(32);
                camNumberTable = new System.Collections.Hashtable(32);
                myHeader = new evHeader();
                myHeader.UCN = UCN;
                myHeader.userID = 0;
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }
        }

        public DeviceRegistry(String smIpAddress, int timeout) : this(smIpAddress) {
            this.Timeout = timeout;
        }

        private bool getNextElement(System.Xml.XmlTextReader reader) {
            try {
                while (reader.Read())
                    if (reader.NodeType == System.Xml.XmlNodeType.Element)
                        break;
                return !reader.EOF;
            } catch (System.Xml.XmlException e) {
                DebugUtility.WriteLine(e.Message);
                return false;
            }
        }

        private bool getEndElement(System.Xml.XmlTextReader reader) {
            try {
                while (reader.Read())
                    if (reader.NodeType == System.Xml.XmlNodeType.EndElement)
                        break;
                return !reader.EOF;
            } catch (System.Xml.XmlException e) {
                DebugUtility.WriteLine(e.Message);
                return false;
            }
        }

        public String getControlURL(String deviceDefinition) {
            try {
                String udn = "";
                System.Xml.XmlTextReader reader = new System.Xml.XmlTextReader(deviceDefinition); // Create an XML reader for this file.
                reader.DtdProcessing = System.Xml.DtdProcessing.Ignore;
                while (getNextElement(reader)) {
                    if (reader.Name == deviceElement)
                        while (getNextElement(reader)) {
                            if (reader.Name == udnUpperCaseElement) {
                                reader.Read();
                                udn = reader.Value;
                            } else if (reader.Name == controlURLElement) {
                                reader.Read(); // read the value piece
                                String controlURL = reader.Value.Substring(9); // strip off the http:// portion of the string
                                String[] controlURLArray = controlURL.Split(new Char[] { '-' });
                                if (udnTable.Contains(udn)) {
                                    System.Collections.Hashtable deviceAttrs = (System.Collections.Hashtable)udnTable[udn];
                                    deviceAttrs.Add(channelNumberElement, controlURLArray[1]);
                                }
                                break;
                            }
                        }
                }
                return string.Empty;
            } catch (System.Xml.XmlException e) {
                DebugUtility.WriteLine(e.Message);
                return string.Empty;
            }
        }

        public System.Collections.Hashtable GetDeviceAttrs(String udn) {
            try {
                return ((System.Collections.Hashtable)udnTable[udn]);
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
                return null;
            }
        }

        public String GetChannelNumber(String udn) {
            try {
                System.Collections.Hashtable deviceAttrs = GetDeviceAttrs(udn);
                String deviceDefinition = (String)deviceAttrs[deviceDescriptionElement];
                if (!deviceAttrs.Contains(channelNumberElement))
                    getControlURL(deviceDefinition);
                return (String)deviceAttrs[channelNumberElement];
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message); // Unable to find UDN
            }
            return null;
        }

        public String GetFriendlyUDN(String friendlyName) {
            try {
                if ((friendlyNameTable != null) && friendlyNameTable.Contains(friendlyName))
                    return (String)friendlyNameTable[friendlyName];
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }
            return null;
        }

        public String GetCamNumberUDN(String camNumber) {
            try {
                if ((camNumberTable != null) && camNumberTable.Contains(camNumber))
                    return (String)camNumberTable[camNumber];
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }
            return null;
        }

        public void Serialize(String fileName) {
            System.Xml.XmlTextWriter xmlWriter = null;
            try {
                xmlWriter = new System.Xml.XmlTextWriter(fileName, null);
                xmlWriter.Formatting = System.Xml.Formatting.Indented;
                xmlWriter.Indentation = 2;
                xmlWriter.Namespaces = false;

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("", "RenvetecDevices", "");     // open devices doc
                xmlWriter.WriteStartElement("", seqNumElement, "");       // open seq num
                xmlWriter.WriteString((String)udnTable[seqNumElement]);
                xmlWriter.WriteEndElement();                              // close seq num
                System.Collections.DictionaryEntry entry;
                System.Collections.Hashtable devices;
                for (System.Collections.IDictionaryEnumerator udnEnum = udnTable.GetEnumerator(); udnEnum.MoveNext(); ) {
                    entry = (System.Collections.DictionaryEntry)udnEnum.Current;
                    devices = entry.Value as System.Collections.Hashtable;
                    if (devices == null)
                        continue;                                         // the seq num, written above

                    xmlWriter.WriteStartElement("", itemElement, "");
                    xmlWriter.WriteStartElement("", udnLowerCaseElement, "");
                    xmlWriter.WriteString(entry.Key.ToString());
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteStartElement("", stateElement, "");
                    xmlWriter.WriteString(devices[stateElement].ToString());
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteStartElement("", attrsElement, "");
                    foreach (String key in devices.Keys) {
                        if (key == udnLowerCaseElement || key == stateElement)
                            continue;
                        xmlWriter.WriteStartElement("", itemElement, "");
                        xmlWriter.WriteStartElement("", "name", "");
                        xmlWriter.WriteString(key);
                        xmlWriter.WriteEndElement();
                        xmlWriter.WriteStartElement("", "value", "");
                        xmlWriter.WriteString(devices[key].ToString());
                        xmlWriter.WriteEndElement();
                        xmlWriter.WriteEndElement();
                    }
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndElement();
                }
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndDocument();
                xmlWriter.Flush();
            } catch (System.Xml.XmlException e) {
                DebugUtility.WriteLine("Exception: {0}", e.ToString());
            } catch (Exception e) {
                DebugUtility.WriteLine("Exception: {0}", e.ToString());
            } finally {
                if (xmlWriter != null)
                    xmlWriter.Close();
            }
        }

        public bool DeSerialize(String fileName) {
            System.Xml.XmlTextReader reader;
            if (System.IO.File.Exists(fileName))
                reader = new System.Xml.XmlTextReader(fileName);
            else
                return false;
            try {
                String udn = "";
                while (getNextElement(reader)) {
                    if (reader.Name == "stateDeltaSeqNum") {
                        reader.Read();
                        udnTable[seqNumElement] = reader.Value;
                    } else if (reader.Name == "item") {
                        System.Collections.Hashtable device = new System.Collections.Hashtable();
                        getNextElement(reader);
                        if (reader.Name == udnLowerCaseElement) {
                            reader.Read();
                            udn = reader.Value;
                        }
                        getNextElement(reader);
                        if (reader.Name == stateElement) {
                            reader.Read();
                            device.Add(stateElement, reader.Value);
                        }
                        getNextElement(reader);
                        if (reader.Name == attrsElement) {
                            while (true) {
                                if (reader.Name == itemElement) {
                                    String name = "";
                                    String value = "";
                                    getNextElement(reader);
                                    if (reader.Name == "name") {
                                        reader.Read();
                                        name = reader.Value;
                                        getEndElement(reader);
                                    }
                                    getNextElement(reader);
                                    if (reader.Name != "value")
                                        continue;
                                    reader.Read();
                                    value = reader.Value;
                                    device.Add(name, value);
                                    getEndElement(reader);
                                }
                                do {
                                    reader.Read();
                                } while (reader.NodeType != System.Xml.XmlNodeType.EndElement && reader.NodeType != System.Xml.XmlNodeType.Element);
                                if (reader.NodeType == System.Xml.XmlNodeType.EndElement && reader.Name == itemElement) {
                                    do {
                                        reader.Read();
                                    } while (reader.NodeType != System.Xml.XmlNodeType.EndElement && reader.NodeType != System.Xml.XmlNodeType.Element);
                                    if (reader.NodeType == System.Xml.XmlNodeType.EndElement && reader.Name == attrsElement)
                                        break;
                                }
                            }
                        }
                        if (device.Contains(friendlyNameElement))
                            if (friendlyNameTable.Contains(device[friendlyNameElement]))
                                friendlyNameTable.Add((String)device[friendlyNameElement] + ":" + udn, udn);
                            else
                                friendlyNameTable.Add(device[friendlyNameElement], udn);
                        else
                            if (friendlyNameTable.Contains(device[sysFriendlyNameElement]))
                            friendlyNameTable.Add((String)device[sysFriendlyNameElement] + ":" + udn, udn);
                        else
                            friendlyNameTable.Add(device[sysFriendlyNameElement], udn);
                        if (device.Contains("SYS_UpnpDeviceType"))
                            foreach (string deviceType in devices)
                                if (((String)device["SYS_UpnpDeviceType"]).Contains(deviceType) && !device.Contains(typeElement))
                                    device.Add(typeElement, deviceType);
                        udnTable.Add(udn, device);
                        if (device.Contains(cameraNumberElement))
                            camNumberTable.Add(device[cameraNumberElement].ToString(), udn);
                    }
                }
                return (udnTable.Count >= 0);
            } catch (System.Xml.XmlException e) {
                DebugUtility.WriteLine(e.Message);
                return false;
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
                return false;
            } finally {
                reader.Close();
            }
        }

        public void InitDevices(UpnpDvcQuery theDvcQuery) {
            try {
                udnTable.Clear();
                camNumberTable.Clear();
                friendlyNameTable.Clear();
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }

            String respSeqNum = "0";
            foreach (String devType in devices) {
                try {
                    theDvcQuery.dvcTypeQueryStrs.item.str = deviceUrnPrefix + devType + deviceUrnPostfix;
                    GetAllDevices(theDvcQuery, devType, respSeqNum);
                } catch (Exception e) {
                    DebugUtility.WriteLine(e.Message);
                }
            }
        }

        public void InitDevices() {
            UpnpDvcQuery theDvcQuery = new UpnpDvcQuery();
            theDvcQuery.queryFlags = (int)QueryFlags.QF_GET_DB_IDS |
                                        (int)QueryFlags.QF_GET_TYPES |
                                        (int)QueryFlags.QF_GET_STATES |
                                        (int)QueryFlags.QF_ALL_ATTRS;
            theDvcQuery.queryFlagsSpecified = true;
            theDvcQuery.stateDeltaSeqNum = "0";
            theDvcQuery.upnpStates = new UpnpStates();
            theDvcQuery.upnpStates.upnpState = (int)State.DM_US_ONLINE;
            theDvcQuery.upnpStates.upnpStateSpecified = true;
            theDvcQuery.dvcTypeQueryStrs = new DvcTypeQueryStrs();
            theDvcQuery.dvcTypeQueryStrs.item = new DvcTypeItem();

            try {
                udnTable.Clear();
                camNumberTable.Clear();
                friendlyNameTable.Clear();
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }

            String respSeqNum = "0";
            foreach (String devType in devices) {
                try {
                    theDvcQuery.dvcTypeQueryStrs.item.str = deviceUrnPrefix + devType + deviceUrnPostfix;
                    GetAllDevices(theDvcQuery, devType, respSeqNum);
                } catch (Exception e) {
                    DebugUtility.WriteLine(e.Message);
                }
                if (!IsConnected)
                    break;
            }
        }

        public void GetCameras() {
            UpnpDvcQuery theDvcQuery = new UpnpDvcQuery();
            theDvcQuery.queryFlags = (int)QueryFlags.QF_GET_DB_IDS |
                                        (int)QueryFlags.QF_GET_TYPES |
                                        (int)QueryFlags.QF_GET_STATES |
                                        (int)QueryFlags.QF_ALL_ATTRS;
            theDvcQuery.queryFlagsSpecified = true;
            theDvcQuery.stateDeltaSeqNum = "0";
            theDvcQuery.upnpStates = new UpnpStates();
            theDvcQuery.upnpStates.upnpState = (int)State.DM_US_ONLINE;
            theDvcQuery.upnpStates.upnpStateSpecified = true;
            theDvcQuery.dvcTypeQueryStrs = new DvcTypeQueryStrs();
            theDvcQuery.dvcTypeQueryStrs.item = new DvcTypeItem();

            try {
                udnTable.Clear();
                camNumberTable.Clear();
                friendlyNameTable.Clear();
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }

            String respSeqNum = "0";
            String devType = "Camera";

            try {
                theDvcQuery.dvcTypeQueryStrs.item.str = deviceUrnPrefix + devType + deviceUrnPostfix;
                GetAllDevices(theDvcQuery, devType, respSeqNum);
            } catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }
        }

        public void RefreshDevices(UpnpDvcQuery theDvcQuery) {
            foreach (String devType in devices) {
                try {
                    if (udnTable == null || udnTable.Count == 0) {
                        udnTable.Clear();
                        camNumberTable.Clear();
                        friendlyNameTable.Clear();
                        InitDevices();
                    }
                    theDvcQuery.dvcTypeQueryStrs.item.str = deviceUrnPrefix + devType + deviceUrnPostfix;
                    GetAllDevices(theDvcQuery, devType, (String)udnTable[seqNumElement]);
                } catch (Exception e) {
                    DebugUtility.WriteLine(e.Message);
                }
            }
        }

        public void RefreshDevices() {
            UpnpDvcQuery theDvcQuery = new UpnpDvcQuery();
            theDvcQuery.queryFlags = (int)QueryFlags.QF_GET_STATES;
            theDvcQuery.queryFlagsSpecified = true;
            theDvcQuery.stateDeltaSeqNum = (String)udnTable[seqNumElement];
            theDvcQuery.upnpStates = new UpnpStates();
            theDvcQuery.upnpStates.upnpState = (int)State.DM_US_ONLINE;
            theDvcQuery.upnpStates.upnpStateSpecified = true;
            theDvcQuery.dvcTypeQueryStrs = new DvcTypeQueryStrs();
            theDvcQuery.dvcTypeQueryStrs.item = new DvcTypeItem();

            foreach (String devType in devices) {
                try {
                    theDvcQuery.dvcTypeQueryStrs.item.str = deviceUrnPrefix + devType + deviceUrnPostfix;
                    GetAllDevices(theDvcQuery, devType, (String)udnTable[seqNumElement]);
                } catch (Exception e) {
                    DebugUtility.WriteLine(e.Message);
                }
            }
        }

        public void GetAllDevices(UpnpDvcQuery theDvcQuery, String deviceType, String seqNum) {
            try {
                int nextVal = 0;
                int queryID = 0;
                do {
                    Page thePage = new Page();
                    if (nextVal == 0) {
                        try {
                            string respSeqNum = GetDevices(theDvcQuery, "", out thePage);
                            if (udnTable.Contains(seqNumElement))
                                udnTable.Remove(seqNumElement);
                            udnTable.Add(seqNumElement, respSeqNum);
                        }
                        catch (System.Net.WebException e) {
                            if (e.Status == System.Net.WebExceptionStatus.Timeout ||
                                e.Status == System.Net.WebExceptionStatus.ConnectFailure) {
                                isConnected = false;
                                break;
                            }
                        }
                        catch (Exception e) {
                            DebugUtility.WriteLine(e.Message);
                        }
                    } else {
                        PageReq theReq = new PageReq();
                        try {
                            theReq.queryId = queryID.ToString();
                            theReq.next = nextVal.ToString();
                            thePage = GetPage(theReq);
                        }
                        catch (Exception e) {
                            DebugUtility.WriteLine(e.Message);
                        }
                    }

                    try {
                        if (thePage != null && thePage.pageResp != null) {
                            queryID = int.Parse(thePage.pageResp.queryId);
                            nextVal = int.Parse(thePage.pageResp.next);
                        } else {
                            queryID = 0;
                            nextVal = 0;
                        }
                    }
                    catch (Exception e) {
                        DebugUtility.WriteLine(e.Message);
                        queryID = 0;
                        nextVal = 0;
                    }


                    try {
                        Item[] pageItems = thePage.item;
                        if (pageItems != null) {
                            foreach (Item pageItem in pageItems) {
                                if (pageItem != null) {
                                    System.Collections.Hashtable tempHashtable = new System.Collections.Hashtable();
                                    tempHashtable.Add(udnLowerCaseElement, pageItem.udn);
                                    tempHashtable.Add(stateElement, pageItem.state);
                                    tempHashtable.Add(typeElement, deviceType);
                                    String value = "";
                                    String name = "";
                                    try {
                                        foreach (AttrItem attrs in pageItem.attrs) {
                                            name = attrs.name;
                                            value = attrs.value;
                                            if (name != null && value != null) {
                                                DebugUtility.WriteLine("attr Name => {0} : Value => {1}", name, value);
                                                tempHashtable.Add(name, value);
                                            }
                                        }
                                    }
                                    catch (Exception e) {
                                        DebugUtility.WriteLine(e.Message);
                                    }

                                    try {
                                        // A device already in the table keeps its entry and names;
                                        // the refresh only replaces the values it brings.
                                        if (udnTable[pageItem.udn] is System.Collections.Hashtable known) {
                                            foreach (System.Collections.DictionaryEntry entry in tempHashtable)
                                                known[entry.Key] = entry.Value;
                                            continue;
                                        }
                                        udnTable.Add(pageItem.udn, tempHashtable);

                                        if (tempHashtable.Contains(friendlyNameElement))
                                        {
                                            DebugUtility.WriteLine("Assigning FriendlyName for {0} : {1}", pageItem.udn, tempHashtable[friendlyNameElement]);
                                            if (friendlyNameTable.Contains(tempHashtable[friendlyNameElement]))
                                                friendlyNameTable.Add((String)tempHashtable[friendlyNameElement] + ":" + pageItem.udn, pageItem.udn); // Check if the table contains the same name, then we make it unique by appending the uuid at the end.
                                            else
                                                friendlyNameTable.Add(tempHashtable[friendlyNameElement], pageItem.udn);
                                        }
                                        else {
                                            if (friendlyNameTable.Contains(tempHashtable[sysFriendlyNameElement]))
                                                friendlyNameTable.Add((String)tempHashtable[sysFriendlyNameElement] + ":" + pageItem.udn, pageItem.udn);
                                            else
                                                friendlyNameTable.Add(tempHashtable[sysFriendlyNameElement], pageItem.udn);
                                        }

                                        if (deviceType == cameraDevice)
                                            if (tempHashtable.Contains(cameraNumberElement))
                                            {
                                                String temp = (String)tempHashtable[cameraNumberElement];
                                                if (temp != null)
                                                    camNumberTable.Add(temp, pageItem.udn);
                                            }
                                    }
                                    catch (Exception e) {
                                        DebugUtility.WriteLine(e.Message);
                                    }
                                }
                            }
                            isConnected = true;
                        }
                    }
                    catch (Exception e) {
                        DebugUtility.WriteLine(e.Message);
                    }
                } while (nextVal > 0);

            }
            catch (Exception e) {
                DebugUtility.WriteLine(e.Message);
            }
        }

        /// <remarks/>
        public DeviceRegistry() {
            this.Url = "http://localhost:49152/control/DeviceRegistry-1";
        }

        /// <remarks/>
        public event SysCfgSetCompletedEventHandler SysCfgSetCompleted;

        /// <remarks/>
        public event SysCfgSetMultiCompletedEventHandler SysCfgSetMultiCompleted;

        /// <remarks/>
        public event SysCfgGetCompletedEventHandler SysCfgGetCompleted;

        /// <remarks/>
        public event SysCfgFilteredGetCompletedEventHandler SysCfgFilteredGetCompleted;

        /// <remarks/>
        public event SysCfgGetMultiCompletedEventHandler SysCfgGetMultiCompleted;

        /// <remarks/>
        public event DeleteDeviceAttributeCompletedEventHandler DeleteDeviceAttributeCompleted;

        /// <remarks/>
        public event DeleteDeviceServiceAttributeCompletedEventHandler DeleteDeviceServiceAttributeCompleted;

        /// <remarks/>
        public event GetDeviceAttributesCompletedEventHandler GetDeviceAttributesCompleted;

        /// <remarks/>
        public event GetDeviceAttributeValueCompletedEventHandler GetDeviceAttributeValueCompleted;

        /// <remarks/>
        public event GetDeviceServiceAttributeValueCompletedEventHandler GetDeviceServiceAttributeValueCompleted;

        /// <remarks/>
        public event GetDevicesByAttrNameCompletedEventHandler GetDevicesByAttrNameCompleted;

        /// <remarks/>
        public event GetDevicesByAttrValueCompletedEventHandler GetDevicesByAttrValueCompleted;

        /// <remarks/>
        public event GetDeviceServiceInfoCompletedEventHandler GetDeviceServiceInfoCompleted;

        /// <remarks/>
        public event GetDeviceServiceTypeCompletedEventHandler GetDeviceServiceTypeCompleted;

        /// <remarks/>
        public event GetDeviceTypeServiceTypesCompletedEventHandler GetDeviceTypeServiceTypesCompleted;

        /// <remarks/>
        public event GetDeviceStateCompletedEventHandler GetDeviceStateCompleted;

        /// <remarks/>
        public event GetDevicesCompletedEventHandler GetDevicesCompleted;

        /// <remarks/>
        public event SetDeviceAttributeCompletedEventHandler SetDeviceAttributeCompleted;

        /// <remarks/>
        public event SetDeviceAttributeValueCompletedEventHandler SetDeviceAttributeValueCompleted;

        /// <remarks/>
        public event SetDeviceServiceAttributeCompletedEventHandler SetDeviceServiceAttributeCompleted;

        /// <remarks/>
        public event SetDeviceServiceAttributeValueCompletedEventHandler SetDeviceServiceAttributeValueCompleted;

        /// <remarks/>
        public event DeviceAliveCompletedEventHandler DeviceAliveCompleted;

        /// <remarks/>
        public event DeviceAlive2CompletedEventHandler DeviceAlive2Completed;

        /// <remarks/>
        public event DeviceByeByeCompletedEventHandler DeviceByeByeCompleted;

        /// <remarks/>
        public event DeleteDeviceCompletedEventHandler DeleteDeviceCompleted;

        /// <remarks/>
        public event DeleteDevicesCompletedEventHandler DeleteDevicesCompleted;

        /// <remarks/>
        public event GetKeyRegWinStateCompletedEventHandler GetKeyRegWinStateCompleted;

        /// <remarks/>
        public event SetKeyRegWinStateCompletedEventHandler SetKeyRegWinStateCompleted;

        /// <remarks/>
        public event GetKeyCompletedEventHandler GetKeyCompleted;

        /// <remarks/>
        public event GetKeysCompletedEventHandler GetKeysCompleted;

        /// <remarks/>
        public event SetKeysCompletedEventHandler SetKeysCompleted;

        /// <remarks/>
        public event GetMaxNonAcceptedKeysCompletedEventHandler GetMaxNonAcceptedKeysCompleted;

        /// <remarks/>
        public event SetMaxNonAcceptedKeysCompletedEventHandler SetMaxNonAcceptedKeysCompleted;

        /// <remarks/>
        public event DeleteKeyCompletedEventHandler DeleteKeyCompleted;

        /// <remarks/>
        public event DeleteKeysCompletedEventHandler DeleteKeysCompleted;

        /// <remarks/>
        public event GetPageCompletedEventHandler GetPageCompleted;

        /// <remarks/>
        public event GetDstOffsetCompletedEventHandler GetDstOffsetCompleted;

        /// <remarks/>
        public event GetTimeZonesCompletedEventHandler GetTimeZonesCompleted;

        /// <remarks/>
        public event SetTimeCompletedEventHandler SetTimeCompleted;

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SysCfgSet", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        public void SysCfgSet([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string name, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string value) {
            this.Invoke("SysCfgSet", new object[] {
                        name,
                        value});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSysCfgSet(string name, string value, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SysCfgSet", new object[] {
                        name,
                        value}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSysCfgSet(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SysCfgSetAsync(string name, string value) {
            this.SysCfgSetAsync(name, value, null);
        }

        /// <remarks/>
        public void SysCfgSetAsync(string name, string value, object userState) {
            if ((this.SysCfgSetOperationCompleted == null)) {
                this.SysCfgSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSysCfgSetOperationCompleted);
            }
            this.InvokeAsync("SysCfgSet", new object[] {
                        name,
                        value}, this.SysCfgSetOperationCompleted, userState);
        }

        private void OnSysCfgSetOperationCompleted(object arg) {
            if ((this.SysCfgSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SysCfgSetCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SysCfgSetMulti", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SysCfgSetMulti([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sysCfgValues) {
            this.Invoke("SysCfgSetMulti", new object[] {
                        sysCfgValues});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSysCfgSetMulti(string sysCfgValues, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SysCfgSetMulti", new object[] {
                        sysCfgValues}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSysCfgSetMulti(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SysCfgSetMultiAsync(string sysCfgValues) {
            this.SysCfgSetMultiAsync(sysCfgValues, null);
        }

        /// <remarks/>
        public void SysCfgSetMultiAsync(string sysCfgValues, object userState) {
            if ((this.SysCfgSetMultiOperationCompleted == null)) {
                this.SysCfgSetMultiOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSysCfgSetMultiOperationCompleted);
            }
            this.InvokeAsync("SysCfgSetMulti", new object[] {
                        sysCfgValues}, this.SysCfgSetMultiOperationCompleted, userState);
        }

        private void OnSysCfgSetMultiOperationCompleted(object arg) {
            if ((this.SysCfgSetMultiCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SysCfgSetMultiCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SysCfgGet", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("value", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SysCfgGet([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string name, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] out string found) {
            object[] results = this.Invoke("SysCfgGet", new object[] {
                        name});
            found = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSysCfgGet(string name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SysCfgGet", new object[] {
                        name}, callback, asyncState);
        }

        /// <remarks/>
        public string EndSysCfgGet(System.IAsyncResult asyncResult, out string found) {
            object[] results = this.EndInvoke(asyncResult);
            found = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void SysCfgGetAsync(string name) {
            this.SysCfgGetAsync(name, null);
        }

        /// <remarks/>
        public void SysCfgGetAsync(string name, object userState) {
            if ((this.SysCfgGetOperationCompleted == null)) {
                this.SysCfgGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSysCfgGetOperationCompleted);
            }
            this.InvokeAsync("SysCfgGet", new object[] {
                        name}, this.SysCfgGetOperationCompleted, userState);
        }

        private void OnSysCfgGetOperationCompleted(object arg) {
            if ((this.SysCfgGetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SysCfgGetCompleted(this, new SysCfgGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SysCfgFilteredGet", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SysCfgFilteredGet([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string name, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string value, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("SysCfgFilteredGet", new object[] {
                        name,
                        value,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSysCfgFilteredGet(string name, string value, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SysCfgFilteredGet", new object[] {
                        name,
                        value,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndSysCfgFilteredGet(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void SysCfgFilteredGetAsync(string name, string value, string pageReq) {
            this.SysCfgFilteredGetAsync(name, value, pageReq, null);
        }

        /// <remarks/>
        public void SysCfgFilteredGetAsync(string name, string value, string pageReq, object userState) {
            if ((this.SysCfgFilteredGetOperationCompleted == null)) {
                this.SysCfgFilteredGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSysCfgFilteredGetOperationCompleted);
            }
            this.InvokeAsync("SysCfgFilteredGet", new object[] {
                        name,
                        value,
                        pageReq}, this.SysCfgFilteredGetOperationCompleted, userState);
        }

        private void OnSysCfgFilteredGetOperationCompleted(object arg) {
            if ((this.SysCfgFilteredGetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SysCfgFilteredGetCompleted(this, new SysCfgFilteredGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SysCfgGetMulti", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SysCfgGetMulti([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sysCfgQuery, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("SysCfgGetMulti", new object[] {
                        sysCfgQuery,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSysCfgGetMulti(string sysCfgQuery, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SysCfgGetMulti", new object[] {
                        sysCfgQuery,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndSysCfgGetMulti(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void SysCfgGetMultiAsync(string sysCfgQuery, string pageReq) {
            this.SysCfgGetMultiAsync(sysCfgQuery, pageReq, null);
        }

        /// <remarks/>
        public void SysCfgGetMultiAsync(string sysCfgQuery, string pageReq, object userState) {
            if ((this.SysCfgGetMultiOperationCompleted == null)) {
                this.SysCfgGetMultiOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSysCfgGetMultiOperationCompleted);
            }
            this.InvokeAsync("SysCfgGetMulti", new object[] {
                        sysCfgQuery,
                        pageReq}, this.SysCfgGetMultiOperationCompleted, userState);
        }

        private void OnSysCfgGetMultiOperationCompleted(object arg) {
            if ((this.SysCfgGetMultiCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SysCfgGetMultiCompleted(this, new SysCfgGetMultiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeleteDeviceAttribute", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("found", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DeleteDeviceAttribute([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName) {
            object[] results = this.Invoke("DeleteDeviceAttribute", new object[] {
                        deviceUdn,
                        attributeName});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteDeviceAttribute(string deviceUdn, string attributeName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteDeviceAttribute", new object[] {
                        deviceUdn,
                        attributeName}, callback, asyncState);
        }

        /// <remarks/>
        public string EndDeleteDeviceAttribute(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void DeleteDeviceAttributeAsync(string deviceUdn, string attributeName) {
            this.DeleteDeviceAttributeAsync(deviceUdn, attributeName, null);
        }

        /// <remarks/>
        public void DeleteDeviceAttributeAsync(string deviceUdn, string attributeName, object userState) {
            if ((this.DeleteDeviceAttributeOperationCompleted == null)) {
                this.DeleteDeviceAttributeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteDeviceAttributeOperationCompleted);
            }
            this.InvokeAsync("DeleteDeviceAttribute", new object[] {
                        deviceUdn,
                        attributeName}, this.DeleteDeviceAttributeOperationCompleted, userState);
        }

        private void OnDeleteDeviceAttributeOperationCompleted(object arg) {
            if ((this.DeleteDeviceAttributeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteDeviceAttributeCompleted(this, new DeleteDeviceAttributeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeleteDeviceServiceAttribute", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("found", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DeleteDeviceServiceAttribute([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string serviceId, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName) {
            object[] results = this.Invoke("DeleteDeviceServiceAttribute", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteDeviceServiceAttribute(string deviceUdn, string serviceId, string attributeName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteDeviceServiceAttribute", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName}, callback, asyncState);
        }

        /// <remarks/>
        public string EndDeleteDeviceServiceAttribute(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void DeleteDeviceServiceAttributeAsync(string deviceUdn, string serviceId, string attributeName) {
            this.DeleteDeviceServiceAttributeAsync(deviceUdn, serviceId, attributeName, null);
        }

        /// <remarks/>
        public void DeleteDeviceServiceAttributeAsync(string deviceUdn, string serviceId, string attributeName, object userState) {
            if ((this.DeleteDeviceServiceAttributeOperationCompleted == null)) {
                this.DeleteDeviceServiceAttributeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteDeviceServiceAttributeOperationCompleted);
            }
            this.InvokeAsync("DeleteDeviceServiceAttribute", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName}, this.DeleteDeviceServiceAttributeOperationCompleted, userState);
        }

        private void OnDeleteDeviceServiceAttributeOperationCompleted(object arg) {
            if ((this.DeleteDeviceServiceAttributeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteDeviceServiceAttributeCompleted(this, new DeleteDeviceServiceAttributeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceAttributes", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceAttributes([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetDeviceAttributes", new object[] {
                        deviceUdn,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceAttributes(string deviceUdn, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceAttributes", new object[] {
                        deviceUdn,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceAttributes(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceAttributesAsync(string deviceUdn, string pageReq) {
            this.GetDeviceAttributesAsync(deviceUdn, pageReq, null);
        }

        /// <remarks/>
        public void GetDeviceAttributesAsync(string deviceUdn, string pageReq, object userState) {
            if ((this.GetDeviceAttributesOperationCompleted == null)) {
                this.GetDeviceAttributesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceAttributesOperationCompleted);
            }
            this.InvokeAsync("GetDeviceAttributes", new object[] {
                        deviceUdn,
                        pageReq}, this.GetDeviceAttributesOperationCompleted, userState);
        }

        private void OnGetDeviceAttributesOperationCompleted(object arg) {
            if ((this.GetDeviceAttributesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceAttributesCompleted(this, new GetDeviceAttributesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceAttributeValue", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("found", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceAttributeValue([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out string attributeValue) {
            object[] results = this.Invoke("GetDeviceAttributeValue", new object[] {
                        deviceUdn,
                        attributeName});
            attributeValue = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceAttributeValue(string deviceUdn, string attributeName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceAttributeValue", new object[] {
                        deviceUdn,
                        attributeName}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceAttributeValue(System.IAsyncResult asyncResult, out string attributeValue) {
            object[] results = this.EndInvoke(asyncResult);
            attributeValue = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceAttributeValueAsync(string deviceUdn, string attributeName) {
            this.GetDeviceAttributeValueAsync(deviceUdn, attributeName, null);
        }

        /// <remarks/>
        public void GetDeviceAttributeValueAsync(string deviceUdn, string attributeName, object userState) {
            if ((this.GetDeviceAttributeValueOperationCompleted == null)) {
                this.GetDeviceAttributeValueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceAttributeValueOperationCompleted);
            }
            this.InvokeAsync("GetDeviceAttributeValue", new object[] {
                        deviceUdn,
                        attributeName}, this.GetDeviceAttributeValueOperationCompleted, userState);
        }

        private void OnGetDeviceAttributeValueOperationCompleted(object arg) {
            if ((this.GetDeviceAttributeValueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceAttributeValueCompleted(this, new GetDeviceAttributeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceServiceAttributeValue", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("found", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceServiceAttributeValue([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string serviceId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out string attributeValue) {
            object[] results = this.Invoke("GetDeviceServiceAttributeValue", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName});
            attributeValue = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceServiceAttributeValue(string deviceUdn, string serviceId, string attributeName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceServiceAttributeValue", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceServiceAttributeValue(System.IAsyncResult asyncResult, out string attributeValue) {
            object[] results = this.EndInvoke(asyncResult);
            attributeValue = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceServiceAttributeValueAsync(string deviceUdn, string serviceId, string attributeName) {
            this.GetDeviceServiceAttributeValueAsync(deviceUdn, serviceId, attributeName, null);
        }

        /// <remarks/>
        public void GetDeviceServiceAttributeValueAsync(string deviceUdn, string serviceId, string attributeName, object userState) {
            if ((this.GetDeviceServiceAttributeValueOperationCompleted == null)) {
                this.GetDeviceServiceAttributeValueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceServiceAttributeValueOperationCompleted);
            }
            this.InvokeAsync("GetDeviceServiceAttributeValue", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName}, this.GetDeviceServiceAttributeValueOperationCompleted, userState);
        }

        private void OnGetDeviceServiceAttributeValueOperationCompleted(object arg) {
            if ((this.GetDeviceServiceAttributeValueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceServiceAttributeValueCompleted(this, new GetDeviceServiceAttributeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDevicesByAttrName", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDevicesByAttrName([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetDevicesByAttrName", new object[] {
                        attributeName,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDevicesByAttrName(string attributeName, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDevicesByAttrName", new object[] {
                        attributeName,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDevicesByAttrName(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDevicesByAttrNameAsync(string attributeName, string pageReq) {
            this.GetDevicesByAttrNameAsync(attributeName, pageReq, null);
        }

        /// <remarks/>
        public void GetDevicesByAttrNameAsync(string attributeName, string pageReq, object userState) {
            if ((this.GetDevicesByAttrNameOperationCompleted == null)) {
                this.GetDevicesByAttrNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDevicesByAttrNameOperationCompleted);
            }
            this.InvokeAsync("GetDevicesByAttrName", new object[] {
                        attributeName,
                        pageReq}, this.GetDevicesByAttrNameOperationCompleted, userState);
        }

        private void OnGetDevicesByAttrNameOperationCompleted(object arg) {
            if ((this.GetDevicesByAttrNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDevicesByAttrNameCompleted(this, new GetDevicesByAttrNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDevicesByAttrValue", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDevicesByAttrValue([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeValue, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetDevicesByAttrValue", new object[] {
                        attributeName,
                        attributeValue,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDevicesByAttrValue(string attributeName, string attributeValue, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDevicesByAttrValue", new object[] {
                        attributeName,
                        attributeValue,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDevicesByAttrValue(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDevicesByAttrValueAsync(string attributeName, string attributeValue, string pageReq) {
            this.GetDevicesByAttrValueAsync(attributeName, attributeValue, pageReq, null);
        }

        /// <remarks/>
        public void GetDevicesByAttrValueAsync(string attributeName, string attributeValue, string pageReq, object userState) {
            if ((this.GetDevicesByAttrValueOperationCompleted == null)) {
                this.GetDevicesByAttrValueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDevicesByAttrValueOperationCompleted);
            }
            this.InvokeAsync("GetDevicesByAttrValue", new object[] {
                        attributeName,
                        attributeValue,
                        pageReq}, this.GetDevicesByAttrValueOperationCompleted, userState);
        }

        private void OnGetDevicesByAttrValueOperationCompleted(object arg) {
            if ((this.GetDevicesByAttrValueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDevicesByAttrValueCompleted(this, new GetDevicesByAttrValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceServiceInfo", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceServiceInfo([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string svcInfoFlags, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetDeviceServiceInfo", new object[] {
                        deviceUdn,
                        svcInfoFlags,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceServiceInfo(string deviceUdn, string svcInfoFlags, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceServiceInfo", new object[] {
                        deviceUdn,
                        svcInfoFlags,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceServiceInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceServiceInfoAsync(string deviceUdn, string svcInfoFlags, string pageReq) {
            this.GetDeviceServiceInfoAsync(deviceUdn, svcInfoFlags, pageReq, null);
        }

        /// <remarks/>
        public void GetDeviceServiceInfoAsync(string deviceUdn, string svcInfoFlags, string pageReq, object userState) {
            if ((this.GetDeviceServiceInfoOperationCompleted == null)) {
                this.GetDeviceServiceInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceServiceInfoOperationCompleted);
            }
            this.InvokeAsync("GetDeviceServiceInfo", new object[] {
                        deviceUdn,
                        svcInfoFlags,
                        pageReq}, this.GetDeviceServiceInfoOperationCompleted, userState);
        }

        private void OnGetDeviceServiceInfoOperationCompleted(object arg) {
            if ((this.GetDeviceServiceInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceServiceInfoCompleted(this, new GetDeviceServiceInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceServiceType", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("serviceType", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceServiceType([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string serviceId) {
            object[] results = this.Invoke("GetDeviceServiceType", new object[] {
                        deviceUdn,
                        serviceId});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceServiceType(string deviceUdn, string serviceId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceServiceType", new object[] {
                        deviceUdn,
                        serviceId}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceServiceType(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceServiceTypeAsync(string deviceUdn, string serviceId) {
            this.GetDeviceServiceTypeAsync(deviceUdn, serviceId, null);
        }

        /// <remarks/>
        public void GetDeviceServiceTypeAsync(string deviceUdn, string serviceId, object userState) {
            if ((this.GetDeviceServiceTypeOperationCompleted == null)) {
                this.GetDeviceServiceTypeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceServiceTypeOperationCompleted);
            }
            this.InvokeAsync("GetDeviceServiceType", new object[] {
                        deviceUdn,
                        serviceId}, this.GetDeviceServiceTypeOperationCompleted, userState);
        }

        private void OnGetDeviceServiceTypeOperationCompleted(object arg) {
            if ((this.GetDeviceServiceTypeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceServiceTypeCompleted(this, new GetDeviceServiceTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceTypeServiceTypes", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceTypeServiceTypes([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceType, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetDeviceTypeServiceTypes", new object[] {
                        deviceType,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceTypeServiceTypes(string deviceType, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceTypeServiceTypes", new object[] {
                        deviceType,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceTypeServiceTypes(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceTypeServiceTypesAsync(string deviceType, string pageReq) {
            this.GetDeviceTypeServiceTypesAsync(deviceType, pageReq, null);
        }

        /// <remarks/>
        public void GetDeviceTypeServiceTypesAsync(string deviceType, string pageReq, object userState) {
            if ((this.GetDeviceTypeServiceTypesOperationCompleted == null)) {
                this.GetDeviceTypeServiceTypesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceTypeServiceTypesOperationCompleted);
            }
            this.InvokeAsync("GetDeviceTypeServiceTypes", new object[] {
                        deviceType,
                        pageReq}, this.GetDeviceTypeServiceTypesOperationCompleted, userState);
        }

        private void OnGetDeviceTypeServiceTypesOperationCompleted(object arg) {
            if ((this.GetDeviceTypeServiceTypesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceTypeServiceTypesCompleted(this, new GetDeviceTypeServiceTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDeviceState", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("upnpState", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDeviceState([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn) {
            object[] results = this.Invoke("GetDeviceState", new object[] {
                        deviceUdn});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDeviceState(string deviceUdn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDeviceState", new object[] {
                        deviceUdn}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDeviceState(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDeviceStateAsync(string deviceUdn) {
            this.GetDeviceStateAsync(deviceUdn, null);
        }

        /// <remarks/>
        public void GetDeviceStateAsync(string deviceUdn, object userState) {
            if ((this.GetDeviceStateOperationCompleted == null)) {
                this.GetDeviceStateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeviceStateOperationCompleted);
            }
            this.InvokeAsync("GetDeviceState", new object[] {
                        deviceUdn}, this.GetDeviceStateOperationCompleted, userState);
        }

        private void OnGetDeviceStateOperationCompleted(object arg) {
            if ((this.GetDeviceStateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDeviceStateCompleted(this, new GetDeviceStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDevices", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("stateDeltaSeqNum", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDevices([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] UpnpDvcQuery upnpDvcQuery, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out Page page) {
            object[] results = this.Invoke("GetDevices", new object[] {
                        upnpDvcQuery,
                        pageReq});
            page = ((Page)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDevices(UpnpDvcQuery upnpDvcQuery, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDevices", new object[] {
                        upnpDvcQuery,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDevices(System.IAsyncResult asyncResult, out Page page) {
            object[] results = this.EndInvoke(asyncResult);
            page = ((Page)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDevicesAsync(UpnpDvcQuery upnpDvcQuery, string pageReq) {
            this.GetDevicesAsync(upnpDvcQuery, pageReq, null);
        }

        /// <remarks/>
        public void GetDevicesAsync(UpnpDvcQuery upnpDvcQuery, string pageReq, object userState) {
            if ((this.GetDevicesOperationCompleted == null)) {
                this.GetDevicesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDevicesOperationCompleted);
            }
            this.InvokeAsync("GetDevices", new object[] {
                        upnpDvcQuery,
                        pageReq}, this.GetDevicesOperationCompleted, userState);
        }

        private void OnGetDevicesOperationCompleted(object arg) {
            if ((this.GetDevicesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDevicesCompleted(this, new GetDevicesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetDeviceAttribute", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("eResult", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SetDeviceAttribute([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string reportChange) {
            object[] results = this.Invoke("SetDeviceAttribute", new object[] {
                        deviceUdn,
                        attributeName,
                        reportChange});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetDeviceAttribute(string deviceUdn, string attributeName, string reportChange, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetDeviceAttribute", new object[] {
                        deviceUdn,
                        attributeName,
                        reportChange}, callback, asyncState);
        }

        /// <remarks/>
        public string EndSetDeviceAttribute(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void SetDeviceAttributeAsync(string deviceUdn, string attributeName, string reportChange) {
            this.SetDeviceAttributeAsync(deviceUdn, attributeName, reportChange, null);
        }

        /// <remarks/>
        public void SetDeviceAttributeAsync(string deviceUdn, string attributeName, string reportChange, object userState) {
            if ((this.SetDeviceAttributeOperationCompleted == null)) {
                this.SetDeviceAttributeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetDeviceAttributeOperationCompleted);
            }
            this.InvokeAsync("SetDeviceAttribute", new object[] {
                        deviceUdn,
                        attributeName,
                        reportChange}, this.SetDeviceAttributeOperationCompleted, userState);
        }

        private void OnSetDeviceAttributeOperationCompleted(object arg) {
            if ((this.SetDeviceAttributeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetDeviceAttributeCompleted(this, new SetDeviceAttributeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetDeviceAttributeValue", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("eResult", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SetDeviceAttributeValue([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeValue, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string reportChange) {
            object[] results = this.Invoke("SetDeviceAttributeValue", new object[] {
                        deviceUdn,
                        attributeName,
                        attributeValue,
                        reportChange});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetDeviceAttributeValue(string deviceUdn, string attributeName, string attributeValue, string reportChange, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetDeviceAttributeValue", new object[] {
                        deviceUdn,
                        attributeName,
                        attributeValue,
                        reportChange}, callback, asyncState);
        }

        /// <remarks/>
        public string EndSetDeviceAttributeValue(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void SetDeviceAttributeValueAsync(string deviceUdn, string attributeName, string attributeValue, string reportChange) {
            this.SetDeviceAttributeValueAsync(deviceUdn, attributeName, attributeValue, reportChange, null);
        }

        /// <remarks/>
        public void SetDeviceAttributeValueAsync(string deviceUdn, string attributeName, string attributeValue, string reportChange, object userState) {
            if ((this.SetDeviceAttributeValueOperationCompleted == null)) {
                this.SetDeviceAttributeValueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetDeviceAttributeValueOperationCompleted);
            }
            this.InvokeAsync("SetDeviceAttributeValue", new object[] {
                        deviceUdn,
                        attributeName,
                        attributeValue,
                        reportChange}, this.SetDeviceAttributeValueOperationCompleted, userState);
        }

        private void OnSetDeviceAttributeValueOperationCompleted(object arg) {
            if ((this.SetDeviceAttributeValueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetDeviceAttributeValueCompleted(this, new SetDeviceAttributeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetDeviceServiceAttribute", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        public void SetDeviceServiceAttribute([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string serviceId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName) {
            this.Invoke("SetDeviceServiceAttribute", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetDeviceServiceAttribute(string deviceUdn, string serviceId, string attributeName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetDeviceServiceAttribute", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSetDeviceServiceAttribute(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SetDeviceServiceAttributeAsync(string deviceUdn, string serviceId, string attributeName) {
            this.SetDeviceServiceAttributeAsync(deviceUdn, serviceId, attributeName, null);
        }

        /// <remarks/>
        public void SetDeviceServiceAttributeAsync(string deviceUdn, string serviceId, string attributeName, object userState) {
            if ((this.SetDeviceServiceAttributeOperationCompleted == null)) {
                this.SetDeviceServiceAttributeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetDeviceServiceAttributeOperationCompleted);
            }
            this.InvokeAsync("SetDeviceServiceAttribute", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName}, this.SetDeviceServiceAttributeOperationCompleted, userState);
        }

        private void OnSetDeviceServiceAttributeOperationCompleted(object arg) {
            if ((this.SetDeviceServiceAttributeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetDeviceServiceAttributeCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetDeviceServiceAttributeValue", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void SetDeviceServiceAttributeValue([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string serviceId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string attributeValue) {
            this.Invoke("SetDeviceServiceAttributeValue", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName,
                        attributeValue});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetDeviceServiceAttributeValue(string deviceUdn, string serviceId, string attributeName, string attributeValue, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetDeviceServiceAttributeValue", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName,
                        attributeValue}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSetDeviceServiceAttributeValue(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SetDeviceServiceAttributeValueAsync(string deviceUdn, string serviceId, string attributeName, string attributeValue) {
            this.SetDeviceServiceAttributeValueAsync(deviceUdn, serviceId, attributeName, attributeValue, null);
        }

        /// <remarks/>
        public void SetDeviceServiceAttributeValueAsync(string deviceUdn, string serviceId, string attributeName, string attributeValue, object userState) {
            if ((this.SetDeviceServiceAttributeValueOperationCompleted == null)) {
                this.SetDeviceServiceAttributeValueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetDeviceServiceAttributeValueOperationCompleted);
            }
            this.InvokeAsync("SetDeviceServiceAttributeValue", new object[] {
                        deviceUdn,
                        serviceId,
                        attributeName,
                        attributeValue}, this.SetDeviceServiceAttributeValueOperationCompleted, userState);
        }

        private void OnSetDeviceServiceAttributeValueOperationCompleted(object arg) {
            if ((this.SetDeviceServiceAttributeValueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetDeviceServiceAttributeValueCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeviceAlive", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("eResult", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DeviceAlive([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceDescUrl, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string timeout, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string recurse, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string sync, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string sysCfgQuery, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq, [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] out string page) {
            object[] results = this.Invoke("DeviceAlive", new object[] {
                        deviceUdn,
                        deviceDescUrl,
                        timeout,
                        recurse,
                        sync,
                        sysCfgQuery,
                        pageReq});
            page = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeviceAlive(string deviceUdn, string deviceDescUrl, string timeout, string recurse, string sync, string sysCfgQuery, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeviceAlive", new object[] {
                        deviceUdn,
                        deviceDescUrl,
                        timeout,
                        recurse,
                        sync,
                        sysCfgQuery,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndDeviceAlive(System.IAsyncResult asyncResult, out string page) {
            object[] results = this.EndInvoke(asyncResult);
            page = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void DeviceAliveAsync(string deviceUdn, string deviceDescUrl, string timeout, string recurse, string sync, string sysCfgQuery, string pageReq) {
            this.DeviceAliveAsync(deviceUdn, deviceDescUrl, timeout, recurse, sync, sysCfgQuery, pageReq, null);
        }

        /// <remarks/>
        public void DeviceAliveAsync(string deviceUdn, string deviceDescUrl, string timeout, string recurse, string sync, string sysCfgQuery, string pageReq, object userState) {
            if ((this.DeviceAliveOperationCompleted == null)) {
                this.DeviceAliveOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeviceAliveOperationCompleted);
            }
            this.InvokeAsync("DeviceAlive", new object[] {
                        deviceUdn,
                        deviceDescUrl,
                        timeout,
                        recurse,
                        sync,
                        sysCfgQuery,
                        pageReq}, this.DeviceAliveOperationCompleted, userState);
        }

        private void OnDeviceAliveOperationCompleted(object arg) {
            if ((this.DeviceAliveCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeviceAliveCompleted(this, new DeviceAliveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeviceAlive2", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("eResult", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DeviceAlive2([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string renewal, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out string page) {
            object[] results = this.Invoke("DeviceAlive2", new object[] {
                        renewal,
                        pageReq});
            page = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeviceAlive2(string renewal, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeviceAlive2", new object[] {
                        renewal,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndDeviceAlive2(System.IAsyncResult asyncResult, out string page) {
            object[] results = this.EndInvoke(asyncResult);
            page = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void DeviceAlive2Async(string renewal, string pageReq) {
            this.DeviceAlive2Async(renewal, pageReq, null);
        }

        /// <remarks/>
        public void DeviceAlive2Async(string renewal, string pageReq, object userState) {
            if ((this.DeviceAlive2OperationCompleted == null)) {
                this.DeviceAlive2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeviceAlive2OperationCompleted);
            }
            this.InvokeAsync("DeviceAlive2", new object[] {
                        renewal,
                        pageReq}, this.DeviceAlive2OperationCompleted, userState);
        }

        private void OnDeviceAlive2OperationCompleted(object arg) {
            if ((this.DeviceAlive2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeviceAlive2Completed(this, new DeviceAlive2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeviceByeBye", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void DeviceByeBye([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn) {
            this.Invoke("DeviceByeBye", new object[] {
                        deviceUdn});
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeviceByeBye(string deviceUdn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeviceByeBye", new object[] {
                        deviceUdn}, callback, asyncState);
        }

        /// <remarks/>
        public void EndDeviceByeBye(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void DeviceByeByeAsync(string deviceUdn) {
            this.DeviceByeByeAsync(deviceUdn, null);
        }

        /// <remarks/>
        public void DeviceByeByeAsync(string deviceUdn, object userState) {
            if ((this.DeviceByeByeOperationCompleted == null)) {
                this.DeviceByeByeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeviceByeByeOperationCompleted);
            }
            this.InvokeAsync("DeviceByeBye", new object[] {
                        deviceUdn}, this.DeviceByeByeOperationCompleted, userState);
        }

        private void OnDeviceByeByeOperationCompleted(object arg) {
            if ((this.DeviceByeByeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeviceByeByeCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeleteDevice", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("deleted", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DeleteDevice([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn) {
            object[] results = this.Invoke("DeleteDevice", new object[] {
                        deviceUdn});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteDevice(string deviceUdn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteDevice", new object[] {
                        deviceUdn}, callback, asyncState);
        }

        /// <remarks/>
        public string EndDeleteDevice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void DeleteDeviceAsync(string deviceUdn) {
            this.DeleteDeviceAsync(deviceUdn, null);
        }

        /// <remarks/>
        public void DeleteDeviceAsync(string deviceUdn, object userState) {
            if ((this.DeleteDeviceOperationCompleted == null)) {
                this.DeleteDeviceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteDeviceOperationCompleted);
            }
            this.InvokeAsync("DeleteDevice", new object[] {
                        deviceUdn}, this.DeleteDeviceOperationCompleted, userState);
        }

        private void OnDeleteDeviceOperationCompleted(object arg) {
            if ((this.DeleteDeviceCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteDeviceCompleted(this, new DeleteDeviceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeleteDevices", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void DeleteDevices([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdns) {
            this.Invoke("DeleteDevices", new object[] {
                        deviceUdns});
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteDevices(string deviceUdns, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteDevices", new object[] {
                        deviceUdns}, callback, asyncState);
        }

        /// <remarks/>
        public void EndDeleteDevices(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void DeleteDevicesAsync(string deviceUdns) {
            this.DeleteDevicesAsync(deviceUdns, null);
        }

        /// <remarks/>
        public void DeleteDevicesAsync(string deviceUdns, object userState) {
            if ((this.DeleteDevicesOperationCompleted == null)) {
                this.DeleteDevicesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteDevicesOperationCompleted);
            }
            this.InvokeAsync("DeleteDevices", new object[] {
                        deviceUdns}, this.DeleteDevicesOperationCompleted, userState);
        }

        private void OnDeleteDevicesOperationCompleted(object arg) {
            if ((this.DeleteDevicesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteDevicesCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetKeyRegWinState", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("count", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetKeyRegWinState() {
            object[] results = this.Invoke("GetKeyRegWinState", new object[0]);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetKeyRegWinState(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetKeyRegWinState", new object[0], callback, asyncState);
        }

        /// <remarks/>
        public string EndGetKeyRegWinState(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetKeyRegWinStateAsync() {
            this.GetKeyRegWinStateAsync(null);
        }

        /// <remarks/>
        public void GetKeyRegWinStateAsync(object userState) {
            if ((this.GetKeyRegWinStateOperationCompleted == null)) {
                this.GetKeyRegWinStateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetKeyRegWinStateOperationCompleted);
            }
            this.InvokeAsync("GetKeyRegWinState", new object[0], this.GetKeyRegWinStateOperationCompleted, userState);
        }

        private void OnGetKeyRegWinStateOperationCompleted(object arg) {
            if ((this.GetKeyRegWinStateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetKeyRegWinStateCompleted(this, new GetKeyRegWinStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetKeyRegWinState", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetKeyRegWinState([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string count) {
            this.Invoke("SetKeyRegWinState", new object[] {
                        count});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetKeyRegWinState(string count, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetKeyRegWinState", new object[] {
                        count}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSetKeyRegWinState(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SetKeyRegWinStateAsync(string count) {
            this.SetKeyRegWinStateAsync(count, null);
        }

        /// <remarks/>
        public void SetKeyRegWinStateAsync(string count, object userState) {
            if ((this.SetKeyRegWinStateOperationCompleted == null)) {
                this.SetKeyRegWinStateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetKeyRegWinStateOperationCompleted);
            }
            this.InvokeAsync("SetKeyRegWinState", new object[] {
                        count}, this.SetKeyRegWinStateOperationCompleted, userState);
        }

        private void OnSetKeyRegWinStateOperationCompleted(object arg) {
            if ((this.SetKeyRegWinStateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetKeyRegWinStateCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetKey", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [return: System.Xml.Serialization.XmlElementAttribute("key", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetKey([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string queryFlags, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out string found) {
            object[] results = this.Invoke("GetKey", new object[] {
                        queryFlags,
                        deviceUdn});
            found = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetKey(string queryFlags, string deviceUdn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetKey", new object[] {
                        queryFlags,
                        deviceUdn}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetKey(System.IAsyncResult asyncResult, out string found) {
            object[] results = this.EndInvoke(asyncResult);
            found = ((string)(results[1]));
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetKeyAsync(string queryFlags, string deviceUdn) {
            this.GetKeyAsync(queryFlags, deviceUdn, null);
        }

        /// <remarks/>
        public void GetKeyAsync(string queryFlags, string deviceUdn, object userState) {
            if ((this.GetKeyOperationCompleted == null)) {
                this.GetKeyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetKeyOperationCompleted);
            }
            this.InvokeAsync("GetKey", new object[] {
                        queryFlags,
                        deviceUdn}, this.GetKeyOperationCompleted, userState);
        }

        private void OnGetKeyOperationCompleted(object arg) {
            if ((this.GetKeyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetKeyCompleted(this, new GetKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetKeys", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetKeys([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string queryFlags, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string acceptedState, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PageReq pageReq) {
            object[] results = this.Invoke("GetKeys", new object[] {
                        queryFlags,
                        acceptedState,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetKeys(string queryFlags, string acceptedState, PageReq pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetKeys", new object[] {
                        queryFlags,
                        acceptedState,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetKeys(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetKeysAsync(string queryFlags, string acceptedState, PageReq pageReq) {
            this.GetKeysAsync(queryFlags, acceptedState, pageReq, null);
        }

        /// <remarks/>
        public void GetKeysAsync(string queryFlags, string acceptedState, PageReq pageReq, object userState) {
            if ((this.GetKeysOperationCompleted == null)) {
                this.GetKeysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetKeysOperationCompleted);
            }
            this.InvokeAsync("GetKeys", new object[] {
                        queryFlags,
                        acceptedState,
                        pageReq}, this.GetKeysOperationCompleted, userState);
        }

        private void OnGetKeysOperationCompleted(object arg) {
            if ((this.GetKeysCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetKeysCompleted(this, new GetKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetKeys", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void SetKeys([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string keys) {
            this.Invoke("SetKeys", new object[] {
                        keys});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetKeys(string keys, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetKeys", new object[] {
                        keys}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSetKeys(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SetKeysAsync(string keys) {
            this.SetKeysAsync(keys, null);
        }

        /// <remarks/>
        public void SetKeysAsync(string keys, object userState) {
            if ((this.SetKeysOperationCompleted == null)) {
                this.SetKeysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetKeysOperationCompleted);
            }
            this.InvokeAsync("SetKeys", new object[] {
                        keys}, this.SetKeysOperationCompleted, userState);
        }

        private void OnSetKeysOperationCompleted(object arg) {
            if ((this.SetKeysCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetKeysCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetMaxNonAcceptedKeys", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("count", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetMaxNonAcceptedKeys() {
            object[] results = this.Invoke("GetMaxNonAcceptedKeys", new object[0]);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetMaxNonAcceptedKeys(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMaxNonAcceptedKeys", new object[0], callback, asyncState);
        }

        /// <remarks/>
        public string EndGetMaxNonAcceptedKeys(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetMaxNonAcceptedKeysAsync() {
            this.GetMaxNonAcceptedKeysAsync(null);
        }

        /// <remarks/>
        public void GetMaxNonAcceptedKeysAsync(object userState) {
            if ((this.GetMaxNonAcceptedKeysOperationCompleted == null)) {
                this.GetMaxNonAcceptedKeysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMaxNonAcceptedKeysOperationCompleted);
            }
            this.InvokeAsync("GetMaxNonAcceptedKeys", new object[0], this.GetMaxNonAcceptedKeysOperationCompleted, userState);
        }

        private void OnGetMaxNonAcceptedKeysOperationCompleted(object arg) {
            if ((this.GetMaxNonAcceptedKeysCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMaxNonAcceptedKeysCompleted(this, new GetMaxNonAcceptedKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetMaxNonAcceptedKeys", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetMaxNonAcceptedKeys([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string count) {
            this.Invoke("SetMaxNonAcceptedKeys", new object[] {
                        count});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetMaxNonAcceptedKeys(string count, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetMaxNonAcceptedKeys", new object[] {
                        count}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSetMaxNonAcceptedKeys(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SetMaxNonAcceptedKeysAsync(string count) {
            this.SetMaxNonAcceptedKeysAsync(count, null);
        }

        /// <remarks/>
        public void SetMaxNonAcceptedKeysAsync(string count, object userState) {
            if ((this.SetMaxNonAcceptedKeysOperationCompleted == null)) {
                this.SetMaxNonAcceptedKeysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetMaxNonAcceptedKeysOperationCompleted);
            }
            this.InvokeAsync("SetMaxNonAcceptedKeys", new object[] {
                        count}, this.SetMaxNonAcceptedKeysOperationCompleted, userState);
        }

        private void OnSetMaxNonAcceptedKeysOperationCompleted(object arg) {
            if ((this.SetMaxNonAcceptedKeysCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetMaxNonAcceptedKeysCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("deleted", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeleteKey", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public string DeleteKey([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn) {
            object[] results = this.Invoke("DeleteKey", new object[] {
                        deviceUdn});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteKey(string deviceUdn, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteKey", new object[] {
                        deviceUdn}, callback, asyncState);
        }

        /// <remarks/>
        public string EndDeleteKey(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void DeleteKeyAsync(string deviceUdn) {
            this.DeleteKeyAsync(deviceUdn, null);
        }

        /// <remarks/>
        public void DeleteKeyAsync(string deviceUdn, object userState) {
            if ((this.DeleteKeyOperationCompleted == null)) {
                this.DeleteKeyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteKeyOperationCompleted);
            }
            this.InvokeAsync("DeleteKey", new object[] {
                        deviceUdn}, this.DeleteKeyOperationCompleted, userState);
        }

        private void OnDeleteKeyOperationCompleted(object arg) {
            if ((this.DeleteKeyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteKeyCompleted(this, new DeleteKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#DeleteKeys", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void DeleteKeys([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdns) {
            this.Invoke("DeleteKeys", new object[] {
                        deviceUdns});
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteKeys(string deviceUdns, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteKeys", new object[] {
                        deviceUdns}, callback, asyncState);
        }

        /// <remarks/>
        public void EndDeleteKeys(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void DeleteKeysAsync(string deviceUdns) {
            this.DeleteKeysAsync(deviceUdns, null);
        }

        /// <remarks/>
        public void DeleteKeysAsync(string deviceUdns, object userState) {
            if ((this.DeleteKeysOperationCompleted == null)) {
                this.DeleteKeysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteKeysOperationCompleted);
            }
            this.InvokeAsync("DeleteKeys", new object[] {
                        deviceUdns}, this.DeleteKeysOperationCompleted, userState);
        }

        private void OnDeleteKeysOperationCompleted(object arg) {
            if ((this.DeleteKeysCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteKeysCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetPage", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Page GetPage([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] PageReq pageReq) {
            object[] results = this.Invoke("GetPage", new object[] {
                        pageReq});
            return ((Page)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetPage(PageReq pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPage", new object[] {
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public Page EndGetPage(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Page)(results[0]));
        }

        /// <remarks/>
        public void GetPageAsync(PageReq pageReq) {
            this.GetPageAsync(pageReq, null);
        }

        /// <remarks/>
        public void GetPageAsync(PageReq pageReq, object userState) {
            if ((this.GetPageOperationCompleted == null)) {
                this.GetPageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPageOperationCompleted);
            }
            this.InvokeAsync("GetPage", new object[] {
                        pageReq}, this.GetPageOperationCompleted, userState);
        }

        private void OnGetPageOperationCompleted(object arg) {
            if ((this.GetPageCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPageCompleted(this, new GetPageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetDstOffset", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("dstOffsetMin", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetDstOffset([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string deviceUdn, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string queryTimeSec) {
            object[] results = this.Invoke("GetDstOffset", new object[] {
                        deviceUdn,
                        queryTimeSec});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDstOffset(string deviceUdn, string queryTimeSec, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDstOffset", new object[] {
                        deviceUdn,
                        queryTimeSec}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetDstOffset(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetDstOffsetAsync(string deviceUdn, string queryTimeSec) {
            this.GetDstOffsetAsync(deviceUdn, queryTimeSec, null);
        }

        /// <remarks/>
        public void GetDstOffsetAsync(string deviceUdn, string queryTimeSec, object userState) {
            if ((this.GetDstOffsetOperationCompleted == null)) {
                this.GetDstOffsetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDstOffsetOperationCompleted);
            }
            this.InvokeAsync("GetDstOffset", new object[] {
                        deviceUdn,
                        queryTimeSec}, this.GetDstOffsetOperationCompleted, userState);
        }

        private void OnGetDstOffsetOperationCompleted(object arg) {
            if ((this.GetDstOffsetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDstOffsetCompleted(this, new GetDstOffsetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#GetTimeZones", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        [System.Web.Services.WebMethodAttribute()]
        [return: System.Xml.Serialization.XmlElementAttribute("page", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetTimeZones([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string offsetBaseSec, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string pageReq) {
            object[] results = this.Invoke("GetTimeZones", new object[] {
                        offsetBaseSec,
                        pageReq});
            return ((string)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetTimeZones(string offsetBaseSec, string pageReq, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTimeZones", new object[] {
                        offsetBaseSec,
                        pageReq}, callback, asyncState);
        }

        /// <remarks/>
        public string EndGetTimeZones(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }

        /// <remarks/>
        public void GetTimeZonesAsync(string offsetBaseSec, string pageReq) {
            this.GetTimeZonesAsync(offsetBaseSec, pageReq, null);
        }

        /// <remarks/>
        public void GetTimeZonesAsync(string offsetBaseSec, string pageReq, object userState) {
            if ((this.GetTimeZonesOperationCompleted == null)) {
                this.GetTimeZonesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTimeZonesOperationCompleted);
            }
            this.InvokeAsync("GetTimeZones", new object[] {
                        offsetBaseSec,
                        pageReq}, this.GetTimeZonesOperationCompleted, userState);
        }

        private void OnGetTimeZonesOperationCompleted(object arg) {
            if ((this.GetTimeZonesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTimeZonesCompleted(this, new GetTimeZonesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.WebMethodAttribute()]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DeviceRegistry:1#SetTime", RequestNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", ResponseNamespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("myHeader")]
        public void SetTime([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string gmtTimeSec, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string tzCoord) {
            this.Invoke("SetTime", new object[] {
                        gmtTimeSec,
                        tzCoord});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSetTime(string gmtTimeSec, string tzCoord, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetTime", new object[] {
                        gmtTimeSec,
                        tzCoord}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSetTime(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SetTimeAsync(string gmtTimeSec, string tzCoord) {
            this.SetTimeAsync(gmtTimeSec, tzCoord, null);
        }

        /// <remarks/>
        public void SetTimeAsync(string gmtTimeSec, string tzCoord, object userState) {
            if ((this.SetTimeOperationCompleted == null)) {
                this.SetTimeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetTimeOperationCompleted);
            }
            this.InvokeAsync("SetTime", new object[] {
                        gmtTimeSec,
                        tzCoord}, this.SetTimeOperationCompleted, userState);
        }

        private void OnSetTimeOperationCompleted(object arg) {
            if ((this.SetTimeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetTimeCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
