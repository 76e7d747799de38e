using System;
using System.Web.Services;
using System.Diagnostics;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Collections.Generic;
using System.Xml;

namespace TelviRex.Services.StreamConfiguration
{

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Web.Services.WebServiceBindingAttribute(Name = "StreamConfiguration", Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class StreamConfiguration : RenvetecProxyBase
    {

        private System.Threading.SendOrPostCallback GetStreamCountOperationCompleted;

        private System.Threading.SendOrPostCallback GetCurrentConfigurationOperationCompleted;

        private System.Threading.SendOrPostCallback QueryOptionsOperationCompleted;

        private System.Threading.SendOrPostCallback SaveSettingsOperationCompleted;

        private System.Threading.SendOrPostCallback GetAllSettingsOperationCompleted;

        private System.Threading.SendOrPostCallback GetAllCurrentConfigurationOperationCompleted;

        private System.Threading.SendOrPostCallback QueryAllOptionsOperationCompleted;

        private System.Threading.SendOrPostCallback SaveAllSettingsOperationCompleted;

        /// <remarks/>
        public event GetStreamCountCompletedEventHandler GetStreamCountCompleted;

        /// <remarks/>
        public event GetCurrentConfigurationCompletedEventHandler GetCurrentConfigurationCompleted;

        /// <remarks/>
        public event QueryOptionsCompletedEventHandler QueryOptionsCompleted;

        /// <remarks/>
        public event SaveSettingsCompletedEventHandler SaveSettingsCompleted;

        /// <remarks/>
        public event GetAllSettingsCompletedEventHandler GetAllSettingsCompleted;

        /// <remarks/>
        public event GetAllCurrentConfigurationCompletedEventHandler GetAllCurrentConfigurationCompleted;

        /// <remarks/>
        public event QueryAllOptionsCompletedEventHandler QueryAllOptionsCompleted;

        /// <remarks/>
        public event SaveAllSettingsCompletedEventHandler SaveAllSettingsCompleted;

        #region Constructors
        public StreamConfiguration(string hostName, int port, uint channelNumber)
            : base(hostName, port, channelNumber)
        {
        }

        /// <remarks/>
        public StreamConfiguration()
        {
            this.Url = "http://localhost:49152/control/StreamConfiguration-1";
        }
        #endregion

        #region Abstract Class/Interface Implementations

        /// <remarks/>
        protected override string GetServiceName() { return "StreamConfiguration"; }

        #endregion

        #region Helper methods
        public QueryResult QueryOptions(eStreamType type, int id, Setting[] filter)
        {
            return QueryOptions(new StreamID(type, id), filter);
        }

        public QueryResult QueryOptions(eStreamType type, int id)
        {
            return QueryOptions(type, id, new Setting[] { } );
        }

        public object QueryOptionsByName(eStreamType type, int id, Setting[] filter, string name)
        {
            object val = null;
            QueryResult options = QueryOptions(type, id, filter);
            if (options != null)
                val = options.FindSettingOption(name);

            return val;
        }

        public object QueryOptionsByName(eStreamType type, int id, string name)
        {
            return QueryOptionsByName(type, id, new Setting[] { }, name);
        }

        public string[] GetAllEncodings(eStreamType type, int id)
        {
            string[] encodings = null;
            try
            {
                object val = QueryOptionsByName(type, id, "encoding");
                if (null != val)
                {
                    if (val is StringEnumeration)
                    {
                        encodings = (val as StringEnumeration).value;
                    }
                }
            }
            catch
            {
                encodings = null;
            }

            return encodings;
        }

        public string[] GetAllVideoEncodings(int id)
        {
            return GetAllEncodings(eStreamType.Video, id);
        }

        public IntRange GetQualityRange(StreamIDSettings settings)
        {
            IntRange range = null;
            try
            {
                string encoding = string.Empty;
                foreach (Setting s in settings.settings)
                {
                    if (s.name == "encoding")
                        encoding = (string)s.Item;
                }

                ConfigurationInfo infoOptions = QueryAllOptions("video", new StreamIDSettings[] { settings });
                QueryResult options = infoOptions.streamInfo[0].result;

                foreach (StreamConfigurationInfo info in infoOptions.streamInfo)
                {
                    if (info.stream.id == settings.stream.id && info.stream.type == settings.stream.type)
                    {
                        options = info.result;
                        break;
                    }
                }

                if (encoding == "JPEG")
                {
                    range = options.FindSettingOption("quality") as IntRange;
                }

                if (range == null)
                {
                    range = options.FindSettingOption("bitrate") as IntRange;
                }
            }
            catch
            {
                range = null;
            }

            return range;
        }

        public IntRange GetQualityRange(int id, string encoding, Resolution res, decimal frameRate)
        {
            StreamIDSettings settings = new StreamIDSettings();
            settings.stream = new StreamID(eStreamType.Video, id);
            settings.settings = new Setting[3];
            settings.settings[0] = new Setting("encoding", encoding);
            settings.settings[1] = new Setting("resolution", res);
            settings.settings[2] = new Setting("framerate", frameRate);
            return GetQualityRange(settings);
        }

        public IntRange GetQualityRange(int id, string encoding, Resolution res)
        {
            StreamIDSettings settings = new StreamIDSettings();
            settings.stream = new StreamID(eStreamType.Video, id);
            settings.settings = new Setting[2];
            settings.settings[0] = new Setting("encoding", encoding);
            settings.settings[1] = new Setting("resolution", res);
            return GetQualityRange(settings);
        }

        public Resolution[] GetAllResolutions(int id, string encoding)
        {
            Resolution[] resolutions = null;
            try
            {
                Setting[] settings = new Setting[1];
                settings[0] = new Setting();
                settings[0].name = "encoding";
                settings[0].Item = encoding;

                QueryResult options = QueryOptions(eStreamType.Video, id, settings);
                object val = options.FindSettingOption("resolution");

                if (val is ResolutionEnumeration)
                {
                    resolutions = (val as ResolutionEnumeration).value;
                }
            }
            catch
            {
                resolutions = null;
            }

            return resolutions;
        }

        public void GetStreamInfo(int id, ref string h264Profile, ref string gopStructure)
        {
            QueryResult options = GetCurrentConfiguration(id);
            h264Profile = (string)options.FindSetting("profile");
            gopStructure = (string)options.FindSetting("gopStructure");
        }

        public decimal[] GetAllFrameRates(int id, string encoding, Resolution res)
        {
            decimal[] frameRates = null;
            try
            {
                Setting[] settings = new Setting[2];
                settings[0] = new Setting();
                settings[0].name  = "encoding";
                settings[0].Item = encoding;
                settings[1] = new Setting();
                settings[1].name = "resolution";
                settings[1].Item = res;

                QueryResult options = QueryOptions(eStreamType.Video, id, settings);
                object val = options.FindSettingOption("framerate");

                if (val is DecimalEnumeration)
                {
                    frameRates = (val as DecimalEnumeration).value;
                }
            }
            catch
            {
                frameRates = null;
            }

            return frameRates;
        }


        public void ConfigureMPEG4(int id, int width, int height, decimal fps, bool overlay, bool sign, int dscp, int bitrate, int gop, string profile, string gopStructure, string rateControl)
        {
            StreamID stream = new StreamID(eStreamType.Video, id);
            List<Setting> settings = new List<Setting>();
            settings.Add(new Setting("encoding", "MPEG4"));
            settings.Add(new Setting("framerate", fps));
            settings.Add(new Setting("resolution", new Resolution(width, height)));
            settings.Add(new Setting("sign", sign));
            settings.Add(new Setting("bitrate", bitrate));
            settings.Add(new Setting("gop", gop));
            settings.Add(new Setting("dscp", dscp));
            settings.Add(new Setting("overlay", overlay));
            if (!String.IsNullOrEmpty(profile))
            {
                settings.Add(new Setting("profile", profile));
            }
            if (!String.IsNullOrEmpty(gopStructure))
            {
                settings.Add(new Setting("gopStructure", gopStructure));
            }
            if (!String.IsNullOrEmpty(rateControl))
            {
                settings.Add(new Setting("rateControl", rateControl));
            }
            SaveStreamSettings(stream, settings.ToArray());
        }

        public void ConfigureH264(int id, int width, int height, decimal fps, bool overlay, int dscp, int bitrate, int gop, string profile, string gopStructure, string rateControl)
        {
            StreamID stream = new StreamID(eStreamType.Video, id);
            List<Setting> settings = new List<Setting>();
            settings.Add(new Setting("encoding", "H264"));
            settings.Add(new Setting("framerate", fps));
            settings.Add(new Setting("resolution", new Resolution(width, height)));
            settings.Add(new Setting("bitrate", bitrate));
            settings.Add(new Setting("gop", gop));
            settings.Add(new Setting("dscp", dscp));
            settings.Add(new Setting("overlay", overlay));
            if (!String.IsNullOrEmpty(profile))
            {
                settings.Add(new Setting("profile", profile));
            }
            if (!String.IsNullOrEmpty(gopStructure))
            {
                settings.Add(new Setting("gopStructure", gopStructure));
            }
            if (!String.IsNullOrEmpty(rateControl))
            {
                settings.Add(new Setting("rateControl", rateControl));
            }
            SaveStreamSettings(stream, settings.ToArray());
        }

        public void ConfigureJPEG(int id, int width, int height, decimal fps, bool overlay, int quality)
        {
            StreamID stream = new StreamID(eStreamType.Video, id);
            List<Setting> settings = new List<Setting>();
            settings.Add(new Setting("encoding", "JPEG"));
            settings.Add(new Setting("framerate", fps));
            settings.Add(new Setting("resolution", new Resolution(width, height)));
            settings.Add(new Setting("bitrate", quality));
            settings.Add(new Setting("overlay", overlay));
            if (CheckForSettingsChange(stream, settings.ToArray()))
                SaveStreamSettings(stream, settings.ToArray());
        }

        public void ConfigureMJPEG(int id, int width, int height, decimal fps, bool overlay, int quality)
        {
            StreamID stream = new StreamID(eStreamType.Video, id);
            List<Setting> settings = new List<Setting>();
            settings.Add(new Setting("encoding", "MJPEG"));
            settings.Add(new Setting("framerate", fps));
            settings.Add(new Setting("resolution", new Resolution(width, height)));
            settings.Add(new Setting("bitrate", quality));
            settings.Add(new Setting("overlay", overlay));
            if (CheckForSettingsChange(stream, settings.ToArray()))
                SaveStreamSettings(stream, settings.ToArray());
        }

        /// <summary>
        /// Translates a stream and its specific settings into a Soap request.
        /// Utilizes SaveAllSettings method and defaults into SaveSettings
        /// if the firmware does not support this operation.
        /// </summary>
        /// <param name="stream">Target Stream to set the settings to</param>
        /// <param name="settings">New Settings for this stream</param>
        public void SaveStreamSettings(StreamID stream, Setting[] settings)
        {
            StreamIDSettings[] allStreams = GetAllSettings(stream.type);

            foreach (StreamIDSettings si in allStreams)
            {
                if (si.stream.id == stream.id && si.stream.type == stream.type)
                {
                    si.settings = settings;
                    break;
                }
            }

            try
            {
                SaveAllSettings(stream.type, allStreams);
            }
            catch (SoapHeaderException)
            {
                SaveSettings(stream, settings);
            }
        }

        public bool CheckForSettingsChange(StreamID stream, Setting[] settings)
        {
            StreamIDSettings[] allStreams = GetAllSettings(stream.type);

            foreach (StreamIDSettings si in allStreams)
            {
                if (si.stream.id == stream.id)
                {
                    foreach (Setting setting in settings)
                    {
                        Setting s = Array.Find(si.settings,
                            delegate(Setting val) { return val.name == setting.name; }
                            );

                        if (s == null)
                        {
                            switch (setting.name.ToLower())
                            {
                                case "encoding":
                                case "framerate":
                                case "resolution":
                                    return true;

                                default:
                                    continue;
                            }
                        }

                        if (s.Item is Resolution && setting.Item is Resolution)
                        {
                            Resolution res1 = s.Item as Resolution;
                            Resolution res2 = setting.Item as Resolution;

                            if (res1.width == res2.width && res1.height == res2.height)
                                continue;
                            else
                                return true;
                        }

                        if (!object.Equals(s.Item, setting.Item))
                            return true;
                    }

                    return false;
                }
            }
            return true;
        }

        public QueryResult GetCurrentConfiguration(int id)
        {
            return GetCurrentConfiguration(new StreamID(eStreamType.Video, id));
        }

        public QueryResult GetCurrentConfiguration()
        {
            return GetCurrentConfiguration(0);
        }
        #endregion

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#GetStreamCount", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("streamCount", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetStreamCount()
        {
            object[] results = this.Invoke("GetStreamCount", new object[0]);
            return ((int)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetStreamCount(System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("GetStreamCount", new object[0], callback, asyncState);
        }

        /// <remarks/>
        public int EndGetStreamCount(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }

        /// <remarks/>
        public void GetStreamCountAsync()
        {
            this.GetStreamCountAsync(null);
        }

        /// <remarks/>
        public void GetStreamCountAsync(object userState)
        {
            if ((this.GetStreamCountOperationCompleted == null))
            {
                this.GetStreamCountOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetStreamCountOperationCompleted);
            }
            this.InvokeAsync("GetStreamCount", new object[0], this.GetStreamCountOperationCompleted, userState);
        }

        private void OnGetStreamCountOperationCompleted(object arg)
        {
            if ((this.GetStreamCountCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetStreamCountCompleted(this, new GetStreamCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#GetCurrentConfiguration", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("result", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public QueryResult GetCurrentConfiguration([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] StreamID stream)
        {
            object[] results = this.Invoke("GetCurrentConfiguration", new object[] {
                        stream});
            return ((QueryResult)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetCurrentConfiguration(StreamID stream, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("GetCurrentConfiguration", new object[] {
                        stream}, callback, asyncState);
        }

        /// <remarks/>
        public QueryResult EndGetCurrentConfiguration(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((QueryResult)(results[0]));
        }

        /// <remarks/>
        public void GetCurrentConfigurationAsync(StreamID stream)
        {
            this.GetCurrentConfigurationAsync(stream, null);
        }

        /// <remarks/>
        public void GetCurrentConfigurationAsync(StreamID stream, object userState)
        {
            if ((this.GetCurrentConfigurationOperationCompleted == null))
            {
                this.GetCurrentConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetCurrentConfiguration", new object[] {
                        stream}, this.GetCurrentConfigurationOperationCompleted, userState);
        }

        private void OnGetCurrentConfigurationOperationCompleted(object arg)
        {
            if ((this.GetCurrentConfigurationCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentConfigurationCompleted(this, new GetCurrentConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#QueryOptions", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("result", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public QueryResult QueryOptions([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] StreamID stream, [System.Xml.Serialization.XmlArrayItemAttribute("setting", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)] [System.Xml.Serialization.XmlArrayAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] Setting[] filter)
        {
            object[] results = this.Invoke("QueryOptions", new object[] {
                        stream,
                        filter});
            return ((QueryResult)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginQueryOptions(StreamID stream, Setting[] filter, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("QueryOptions", new object[] {
                        stream,
                        filter}, callback, asyncState);
        }

        /// <remarks/>
        public QueryResult EndQueryOptions(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((QueryResult)(results[0]));
        }

        /// <remarks/>
        public void QueryOptionsAsync(StreamID stream, Setting[] filter)
        {
            this.QueryOptionsAsync(stream, filter, null);
        }

        /// <remarks/>
        public void QueryOptionsAsync(StreamID stream, Setting[] filter, object userState)
        {
            if ((this.QueryOptionsOperationCompleted == null))
            {
                this.QueryOptionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryOptionsOperationCompleted);
            }
            this.InvokeAsync("QueryOptions", new object[] {
                        stream,
                        filter}, this.QueryOptionsOperationCompleted, userState);
        }

        private void OnQueryOptionsOperationCompleted(object arg)
        {
            if ((this.QueryOptionsCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryOptionsCompleted(this, new QueryOptionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#SaveSettings", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SaveSettings([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] StreamID stream, [System.Xml.Serialization.XmlArrayItemAttribute("setting", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)] [System.Xml.Serialization.XmlArrayAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] Setting[] settings)
        {
            this.Invoke("SaveSettings", new object[] {
                        stream,
                        settings});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveSettings(StreamID stream, Setting[] settings, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("SaveSettings", new object[] {
                        stream,
                        settings}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSaveSettings(System.IAsyncResult asyncResult)
        {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SaveSettingsAsync(StreamID stream, Setting[] settings)
        {
            this.SaveSettingsAsync(stream, settings, null);
        }

        /// <remarks/>
        public void SaveSettingsAsync(StreamID stream, Setting[] settings, object userState)
        {
            if ((this.SaveSettingsOperationCompleted == null))
            {
                this.SaveSettingsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveSettingsOperationCompleted);
            }
            this.InvokeAsync("SaveSettings", new object[] {
                        stream,
                        settings}, this.SaveSettingsOperationCompleted, userState);
        }

        private void OnSaveSettingsOperationCompleted(object arg)
        {
            if ((this.SaveSettingsCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveSettingsCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#GetAllSettings", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayAttribute("streamSettingsList", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("streamIDSettings", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)]
        public StreamIDSettings[] GetAllSettings([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string streamType)
        {
            object[] results = this.Invoke("GetAllSettings", new object[] {
                        streamType});
            return ((StreamIDSettings[])(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetAllSettings(string streamType, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("GetAllSettings", new object[] {
                        streamType}, callback, asyncState);
        }

        /// <remarks/>
        public StreamIDSettings[] EndGetAllSettings(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((StreamIDSettings[])(results[0]));
        }

        /// <remarks/>
        public void GetAllSettingsAsync(string streamType)
        {
            this.GetAllSettingsAsync(streamType, null);
        }

        /// <remarks/>
        public void GetAllSettingsAsync(string streamType, object userState)
        {
            if ((this.GetAllSettingsOperationCompleted == null))
            {
                this.GetAllSettingsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllSettingsOperationCompleted);
            }
            this.InvokeAsync("GetAllSettings", new object[] {
                        streamType}, this.GetAllSettingsOperationCompleted, userState);
        }

        private void OnGetAllSettingsOperationCompleted(object arg)
        {
            if ((this.GetAllSettingsCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllSettingsCompleted(this, new GetAllSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#GetAllCurrentConfiguration", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("result", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ConfigurationInfo GetAllCurrentConfiguration([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string streamType)
        {
            object[] results = this.Invoke("GetAllCurrentConfiguration", new object[] {
                        streamType});
            return ((ConfigurationInfo)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetAllCurrentConfiguration(string streamType, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("GetAllCurrentConfiguration", new object[] {
                        streamType}, callback, asyncState);
        }

        /// <remarks/>
        public ConfigurationInfo EndGetAllCurrentConfiguration(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((ConfigurationInfo)(results[0]));
        }

        /// <remarks/>
        public void GetAllCurrentConfigurationAsync(string streamType)
        {
            this.GetAllCurrentConfigurationAsync(streamType, null);
        }

        /// <remarks/>
        public void GetAllCurrentConfigurationAsync(string streamType, object userState)
        {
            if ((this.GetAllCurrentConfigurationOperationCompleted == null))
            {
                this.GetAllCurrentConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllCurrentConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetAllCurrentConfiguration", new object[] {
                        streamType}, this.GetAllCurrentConfigurationOperationCompleted, userState);
        }

        private void OnGetAllCurrentConfigurationOperationCompleted(object arg)
        {
            if ((this.GetAllCurrentConfigurationCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllCurrentConfigurationCompleted(this, new GetAllCurrentConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#QueryAllOptions", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("result", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ConfigurationInfo QueryAllOptions([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string streamType, [System.Xml.Serialization.XmlArrayAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlArrayItemAttribute("streamIDSettings", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)] StreamIDSettings[] streamSettingsList)
        {
            object[] results = this.Invoke("QueryAllOptions", new object[] {
                        streamType,
                        streamSettingsList});
            return ((ConfigurationInfo)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginQueryAllOptions(string streamType, StreamIDSettings[] streamSettingsList, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("QueryAllOptions", new object[] {
                        streamType,
                        streamSettingsList}, callback, asyncState);
        }

        /// <remarks/>
        public ConfigurationInfo EndQueryAllOptions(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((ConfigurationInfo)(results[0]));
        }

        /// <remarks/>
        public void QueryAllOptionsAsync(string streamType, StreamIDSettings[] streamSettingsList)
        {
            this.QueryAllOptionsAsync(streamType, streamSettingsList, null);
        }

        /// <remarks/>
        public void QueryAllOptionsAsync(string streamType, StreamIDSettings[] streamSettingsList, object userState)
        {
            if ((this.QueryAllOptionsOperationCompleted == null))
            {
                this.QueryAllOptionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryAllOptionsOperationCompleted);
            }
            this.InvokeAsync("QueryAllOptions", new object[] {
                        streamType,
                        streamSettingsList}, this.QueryAllOptionsOperationCompleted, userState);
        }

        private void OnQueryAllOptionsOperationCompleted(object arg)
        {
            if ((this.QueryAllOptionsCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryAllOptionsCompleted(this, new QueryAllOptionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamConfiguration:1#SaveAllSettings", RequestNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", ResponseNamespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SaveAllSettings([System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string streamType, [System.Xml.Serialization.XmlArrayAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlArrayItemAttribute("streamIDSettings", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)] StreamIDSettings[] streamSettingsList)
        {
            this.Invoke("SaveAllSettings", new object[] {
                        streamType,
                        streamSettingsList});
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveAllSettings(string streamType, StreamIDSettings[] streamSettingsList, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("SaveAllSettings", new object[] {
                        streamType,
                        streamSettingsList}, callback, asyncState);
        }

        /// <remarks/>
        public void EndSaveAllSettings(System.IAsyncResult asyncResult)
        {
            this.EndInvoke(asyncResult);
        }

        /// <remarks/>
        public void SaveAllSettingsAsync(string streamType, StreamIDSettings[] streamSettingsList)
        {
            this.SaveAllSettingsAsync(streamType, streamSettingsList, null);
        }

        /// <remarks/>
        public void SaveAllSettingsAsync(string streamType, StreamIDSettings[] streamSettingsList, object userState)
        {
            if ((this.SaveAllSettingsOperationCompleted == null))
            {
                this.SaveAllSettingsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveAllSettingsOperationCompleted);
            }
            this.InvokeAsync("SaveAllSettings", new object[] {
                        streamType,
                        streamSettingsList}, this.SaveAllSettingsOperationCompleted, userState);
        }

        private void OnSaveAllSettingsOperationCompleted(object arg)
        {
            if ((this.SaveAllSettingsCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveAllSettingsCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetStreamCountCompletedEventHandler(object sender, GetStreamCountCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetCurrentConfigurationCompletedEventHandler(object sender, GetCurrentConfigurationCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void QueryOptionsCompletedEventHandler(object sender, QueryOptionsCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void SaveSettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetAllSettingsCompletedEventHandler(object sender, GetAllSettingsCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetAllCurrentConfigurationCompletedEventHandler(object sender, GetAllCurrentConfigurationCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void QueryAllOptionsCompletedEventHandler(object sender, QueryAllOptionsCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void SaveAllSettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
}
