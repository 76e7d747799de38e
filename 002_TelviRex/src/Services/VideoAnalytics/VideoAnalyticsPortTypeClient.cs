namespace TelviRex.Services.VideoAnalytics {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    public class VideoAnalyticsPortTypeClient : System.ServiceModel.ClientBase<VideoAnalyticsPortType>, VideoAnalyticsPortType {

        public string ServiceName {
            get {
                return "VideoAnalyticsV2";
            }
        }

        public VideoAnalyticsPortTypeClient() {
        }

        public VideoAnalyticsPortTypeClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public VideoAnalyticsPortTypeClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public VideoAnalyticsPortTypeClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public VideoAnalyticsPortTypeClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetBehaviorAvailabilityResponse VideoAnalyticsPortType.GetBehaviorAvailability(GetBehaviorAvailabilityRequest request) {
            return base.Channel.GetBehaviorAvailability(request);
        }
        
        public Behavior[] GetBehaviorAvailability(int profileId) {
            GetBehaviorAvailabilityRequest inValue = new GetBehaviorAvailabilityRequest();
            inValue.profileId = profileId;
            GetBehaviorAvailabilityResponse retVal = ((VideoAnalyticsPortType)(this)).GetBehaviorAvailability(inValue);
            return retVal.behaviors;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetBehaviorAvailabilityResponse VideoAnalyticsPortType.GetBehaviorAvailability2(GetBehaviorAvailability2Request request) {
            return base.Channel.GetBehaviorAvailability2(request);
        }
        
        public Behavior[] GetBehaviorAvailability2(string[] activeBehaviors) {
            GetBehaviorAvailability2Request inValue = new GetBehaviorAvailability2Request();
            inValue.activeBehaviors = activeBehaviors;
            GetBehaviorAvailabilityResponse retVal = ((VideoAnalyticsPortType)(this)).GetBehaviorAvailability2(inValue);
            return retVal.behaviors;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteProfileResponse VideoAnalyticsPortType.ExecuteProfile(ExecuteProfileRequest request) {
            return base.Channel.ExecuteProfile(request);
        }
        
        public void ExecuteProfile(int id) {
            ExecuteProfileRequest inValue = new ExecuteProfileRequest();
            inValue.id = id;
            ((VideoAnalyticsPortType)(this)).ExecuteProfile(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetActiveProfileResponse VideoAnalyticsPortType.GetActiveProfile(GetActiveProfileRequest request) {
            return base.Channel.GetActiveProfile(request);
        }
        
        public int GetActiveProfile() {
            GetActiveProfileRequest inValue = new GetActiveProfileRequest();
            GetActiveProfileResponse retVal = ((VideoAnalyticsPortType)(this)).GetActiveProfile(inValue);
            return retVal.profileId;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProfileListResponse VideoAnalyticsPortType.GetProfileList(GetProfileListRequest request) {
            return base.Channel.GetProfileList(request);
        }
        
        public ProfileSummary[] GetProfileList() {
            GetProfileListRequest inValue = new GetProfileListRequest();
            GetProfileListResponse retVal = ((VideoAnalyticsPortType)(this)).GetProfileList(inValue);
            return retVal.profileList;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        StopProfileResponse VideoAnalyticsPortType.StopProfile(StopProfileRequest request) {
            return base.Channel.StopProfile(request);
        }
        
        public void StopProfile(int profileId) {
            StopProfileRequest inValue = new StopProfileRequest();
            inValue.profileId = profileId;
            ((VideoAnalyticsPortType)(this)).StopProfile(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AlgorithmControlResponse VideoAnalyticsPortType.AlgorithmControl(AlgorithmControlRequest request) {
            return base.Channel.AlgorithmControl(request);
        }
        
        public void AlgorithmControl(int command) {
            AlgorithmControlRequest inValue = new AlgorithmControlRequest();
            inValue.command = command;
            ((VideoAnalyticsPortType)(this)).AlgorithmControl(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        DeleteProfileBehaviorResponse VideoAnalyticsPortType.DeleteProfileBehavior(DeleteProfileBehaviorRequest request) {
            return base.Channel.DeleteProfileBehavior(request);
        }
        
        public void DeleteProfileBehavior(int profileId, string behaviorId) {
            DeleteProfileBehaviorRequest inValue = new DeleteProfileBehaviorRequest();
            inValue.profileId = profileId;
            inValue.behaviorId = behaviorId;
            ((VideoAnalyticsPortType)(this)).DeleteProfileBehavior(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetDefaultConfigurationResponse VideoAnalyticsPortType.GetDefaultConfiguration(GetDefaultConfigurationRequest request) {
            return base.Channel.GetDefaultConfiguration(request);
        }
        
        public string GetDefaultConfiguration(string behaviorId) {
            GetDefaultConfigurationRequest inValue = new GetDefaultConfigurationRequest();
            inValue.behaviorId = behaviorId;
            GetDefaultConfigurationResponse retVal = ((VideoAnalyticsPortType)(this)).GetDefaultConfiguration(inValue);
            return retVal.config;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetDefaultSceneResponse VideoAnalyticsPortType.GetDefaultScene(GetDefaultSceneRequest request) {
            return base.Channel.GetDefaultScene(request);
        }
        
        public string GetDefaultScene() {
            GetDefaultSceneRequest inValue = new GetDefaultSceneRequest();
            GetDefaultSceneResponse retVal = ((VideoAnalyticsPortType)(this)).GetDefaultScene(inValue);
            return retVal.scene;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProfileBehaviorResponse VideoAnalyticsPortType.GetProfileBehavior(GetProfileBehaviorRequest request) {
            return base.Channel.GetProfileBehavior(request);
        }
        
        public string GetProfileBehavior(int profileId, string behaviorId) {
            GetProfileBehaviorRequest inValue = new GetProfileBehaviorRequest();
            inValue.profileId = profileId;
            inValue.behaviorId = behaviorId;
            GetProfileBehaviorResponse retVal = ((VideoAnalyticsPortType)(this)).GetProfileBehavior(inValue);
            return retVal.config;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SetProfileBehaviorResponse VideoAnalyticsPortType.SetProfileBehavior(SetProfileBehaviorRequest request) {
            return base.Channel.SetProfileBehavior(request);
        }
        
        public void SetProfileBehavior(int profileId, string behaviorId, string config) {
            SetProfileBehaviorRequest inValue = new SetProfileBehaviorRequest();
            inValue.profileId = profileId;
            inValue.behaviorId = behaviorId;
            inValue.config = config;
            ((VideoAnalyticsPortType)(this)).SetProfileBehavior(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProfileSceneResponse VideoAnalyticsPortType.GetProfileScene(GetProfileSceneRequest request) {
            return base.Channel.GetProfileScene(request);
        }
        
        public string GetProfileScene(int profileId) {
            GetProfileSceneRequest inValue = new GetProfileSceneRequest();
            inValue.profileId = profileId;
            GetProfileSceneResponse retVal = ((VideoAnalyticsPortType)(this)).GetProfileScene(inValue);
            return retVal.scene;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CreateProfileResponse VideoAnalyticsPortType.CreateProfile(CreateProfileRequest request) {
            return base.Channel.CreateProfile(request);
        }
        
        public int CreateProfile(string name) {
            CreateProfileRequest inValue = new CreateProfileRequest();
            inValue.name = name;
            CreateProfileResponse retVal = ((VideoAnalyticsPortType)(this)).CreateProfile(inValue);
            return retVal.profileId;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        DeleteProfileResponse VideoAnalyticsPortType.DeleteProfile(DeleteProfileRequest request) {
            return base.Channel.DeleteProfile(request);
        }
        
        public void DeleteProfile(int profileId) {
            DeleteProfileRequest inValue = new DeleteProfileRequest();
            inValue.profileId = profileId;
            ((VideoAnalyticsPortType)(this)).DeleteProfile(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SetProfileSceneResponse VideoAnalyticsPortType.SetProfileScene(SetProfileSceneRequest request) {
            return base.Channel.SetProfileScene(request);
        }
        
        public void SetProfileScene(int profileId, string scene) {
            SetProfileSceneRequest inValue = new SetProfileSceneRequest();
            inValue.profileId = profileId;
            inValue.scene = scene;
            ((VideoAnalyticsPortType)(this)).SetProfileScene(inValue);
        }
    }
}
