namespace TelviRex.Services.VideoOutput {
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Xml.Serialization;
    using System;
    using System.Xml.Schema;
    using System.Drawing;
    using TelviRex.Video;
    
    [System.Serializable]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:VideoOutput:1")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class StreamParameters {
        
        private string displayNameField;
        
        private string eventTypeField;
        
        private int preAlarmDurationInManualRecordField;
        
        private StreamSession streamSessionField;
        
        private Compatibility compatabilityField;
        
        private VideoQuality videoQualityField;
        
        public void InitStreamSession(string ip, int port, bool iFrameOnly)
        {
            if (this.streamSession == null)
            {
                this.streamSession = new StreamSession();
            }

            if (this.streamSession != null)
            {
                var ub = new UriBuilder("rtp", ip, port);
                this.streamSession.transportURL = ub.ToString().TrimEnd('/');
                this.streamSession.iFrameOnly = iFrameOnly ? 1 : 0;
            }
        }

        public string StreamName
        {
            get
            {
                if (!string.IsNullOrEmpty(this.displayName))
                {
                    return this.displayName;
                }

                if (this.streamSession != null)
                {
                    return this.streamSession.displayName;
                }

                return null;
            }
        }

        public override string ToString()
        {
            return string.Format("{0}; {1} to {2}; {3}", this.StreamName, this.StartTime, this.EndTime, this.streamSession != null ? this.streamSession.sourceURI : null);
        }
        
        public decimal FrameRate
        {
            get
            {
                if (this.videoQuality == null)
                {
                    return 0;
                }

                return this.videoQuality.framerate;
            }
        }

        public string Format
        {
            get
            {
                if (this.videoQuality == null)
                {
                    return null;
                }

                return this.videoQuality.format;
            }
        }

        public Size Resolution
        {
            get
            {
                Size resolution = Size.Empty;

                if (this.compatability != null &&
                    this.compatability.resolution != null &&
                    this.compatability.resolution.widthSpecified &&
                    this.compatability.resolution.heightSpecified)
                {
                    int width = Convert.ToInt32(this.compatability.resolution.width);
                    int height = Convert.ToInt32(this.compatability.resolution.height);
                    resolution = new Size(width, height);
                }

                return resolution;
            }
        }

        public string StartTime
        {
            get
            {
                if (this.streamSession == null)
                {
                    return null;
                }
                return this.streamSession.startTime;
            }
        }

        public string EndTime
        {
            get
            {
                if (this.streamSession == null)
                {
                    return null;
                }
                return this.streamSession.endTime;
            }
        }

        public string SessionID
        {
            get
            {
                if (this.streamSession == null)
                {
                    return null;
                }

                return this.streamSession.sessionId;
            }
            set
            {
                if (this.streamSession == null)
                {
                    this.streamSession = new StreamSession();
                }

                if (this.streamSession != null)
                {
                    this.streamSession.sessionId = value;
                }
            }
        }

        public uint RefreshInterval
        {
            get
            {
                if (this.streamSession == null)
                {
                    return 900;
                }

                return this.streamSession.refreshInterval;
            }
        }

        public eTVFormat TVFormat
        {
            get
            {
                eTVFormat result = eTVFormat.Unknown;

                if (this.videoQuality != null)
                {
                    switch (this.videoQuality.tvformat)
                    {
                        case 0: //NTSC
                            result = eTVFormat.NTSC;
                            break;
                        case 1: //PAL
                            result = eTVFormat.PAL;
                            break;
                    }
                }

                return result;
            }
        }

        public bool TransportUrlUseSourceAddress
        {
            get 
            {
                if (this.streamSession == null)
                {
                    return false;
                }

                if (string.IsNullOrEmpty(this.streamSession.transportUrlUseSourceAddress))
                {
                    return false;
                }

                return bool.Parse(this.streamSession.transportUrlUseSourceAddress);
            }
            set 
            {
                if (this.streamSession == null)
                {
                    this.streamSession = new StreamSession();
                }

                this.streamSession.transportUrlUseSourceAddress = value.ToString();
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string displayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string eventType {
            get {
                return this.eventTypeField;
            }
            set {
                this.eventTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int preAlarmDurationInManualRecord {
            get {
                return this.preAlarmDurationInManualRecordField;
            }
            set {
                this.preAlarmDurationInManualRecordField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public StreamSession streamSession {
            get {
                return this.streamSessionField;
            }
            set {
                this.streamSessionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Compatibility compatability {
            get {
                return this.compatabilityField;
            }
            set {
                this.compatabilityField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public VideoQuality videoQuality {
            get {
                return this.videoQualityField;
            }
            set {
                this.videoQualityField = value;
            }
        }
    }
}
