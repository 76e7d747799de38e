namespace TelviRex.Services.VideoAnalytics {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="urn:schemas-dranetia-com:service:VideoAnalytics:2", ConfigurationName="TelviRex.Services.VideoAnalytics.VideoAnalyticsPortType")]
    public interface VideoAnalyticsPortType {
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetBehaviorAvailability", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="behaviors")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetBehaviorAvailabilityResponse GetBehaviorAvailability(TelviRex.Services.VideoAnalytics.GetBehaviorAvailabilityRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetBehaviorAvailability2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetBehaviorAvailabilityResponse GetBehaviorAvailability2(TelviRex.Services.VideoAnalytics.GetBehaviorAvailability2Request request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#ExecuteProfile", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.ExecuteProfileResponse ExecuteProfile(TelviRex.Services.VideoAnalytics.ExecuteProfileRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetActiveProfile", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="profileId")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetActiveProfileResponse GetActiveProfile(TelviRex.Services.VideoAnalytics.GetActiveProfileRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetProfileList", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="profileList")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetProfileListResponse GetProfileList(TelviRex.Services.VideoAnalytics.GetProfileListRequest request);

        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#StopProfile", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.StopProfileResponse StopProfile(TelviRex.Services.VideoAnalytics.StopProfileRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#AlgorithmControl", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.AlgorithmControlResponse AlgorithmControl(TelviRex.Services.VideoAnalytics.AlgorithmControlRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#DeleteProfileBehavior", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.DeleteProfileBehaviorResponse DeleteProfileBehavior(TelviRex.Services.VideoAnalytics.DeleteProfileBehaviorRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetDefaultConfiguration", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="config")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetDefaultConfigurationResponse GetDefaultConfiguration(TelviRex.Services.VideoAnalytics.GetDefaultConfigurationRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetDefaultScene", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="scene")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetDefaultSceneResponse GetDefaultScene(TelviRex.Services.VideoAnalytics.GetDefaultSceneRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetProfileBehavior", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="config")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetProfileBehaviorResponse GetProfileBehavior(TelviRex.Services.VideoAnalytics.GetProfileBehaviorRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#SetProfileBehavior", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.SetProfileBehaviorResponse SetProfileBehavior(TelviRex.Services.VideoAnalytics.SetProfileBehaviorRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#GetProfileScene", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="scene")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.GetProfileSceneResponse GetProfileScene(TelviRex.Services.VideoAnalytics.GetProfileSceneRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#CreateProfile", ReplyAction="*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name="profileId")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.CreateProfileResponse CreateProfile(TelviRex.Services.VideoAnalytics.CreateProfileRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#DeleteProfile", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.DeleteProfileResponse DeleteProfile(TelviRex.Services.VideoAnalytics.DeleteProfileRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="urn:schemas-dranetia-com:service:VideoAnalytics:2#SetProfileScene", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        TelviRex.Services.VideoAnalytics.SetProfileSceneResponse SetProfileScene(TelviRex.Services.VideoAnalytics.SetProfileSceneRequest request);
    }
}
