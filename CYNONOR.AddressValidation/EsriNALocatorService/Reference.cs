namespace CYNONOR.AddressValidation.EsriNALocatorService {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0", ConfigurationName="EsriNALocatorService.GeocodeServerPort")]
    public interface GeocodeServerPort {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GeocodeAddresses", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GeocodeAddressesResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesResponse GeocodeAddresses(CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/ReverseGeocode2", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/ReverseGeocode2Response")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Response ReverseGeocode2(CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Request request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetResultFields", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetResultFieldsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsResponse GetResultFields(CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetAddressFields", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetAddressFieldsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsResponse GetAddressFields(CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/ReverseGeocode", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/ReverseGeocodeResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeResponse ReverseGeocode(CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetDefaultInputFieldMapping", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetDefaultInputFieldMappingResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingResponse GetDefaultInputFieldMapping(CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetCandidateFields", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetCandidateFieldsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsResponse GetCandidateFields(CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetIntersectionCandidateFields", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetIntersectionCandidateFieldsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsResponse GetIntersectionCandidateFields(CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/FindAddressCandidates", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/FindAddressCandidatesResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesResponse FindAddressCandidates(CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetSingleLineAddressField", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetSingleLineAddressFieldResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldResponse GetSingleLineAddressField(CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/FindAddressCandidates2", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/FindAddressCandidates2Response")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Response FindAddressCandidates2(CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Request request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/StandardizeAddress", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/StandardizeAddressResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressResponse StandardizeAddress(CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetLocatorProperties", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetLocatorPropertiesResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesResponse GetLocatorProperties(CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GeocodeAddress", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GeocodeAddressResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressResponse GeocodeAddress(CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetStandardizedIntersectionFields", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetStandardizedIntersectionFieldsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsResponse GetStandardizedIntersectionFields(CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetStandardizedFields", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/GeocodeServerPort/GetStandardizedFieldsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsResponse GetStandardizedFields(CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsRequest request);
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class RecordSet {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class PropertySet {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class Point {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class QueryResult {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class QueryResultOptions {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class Fields {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class Field {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GeocodeAddresses", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GeocodeAddressesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.RecordSet AddressTable;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet AddressFieldMapping;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=2)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GeocodeAddressesResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GeocodeAddressesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.RecordSet ResultTable;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReverseGeocode2", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class ReverseGeocode2Request {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Point Location;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public bool ReturnIntersection;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=2)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=3)]
        public CYNONOR.AddressValidation.EsriNALocatorService.QueryResultOptions QueryResultOptions;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReverseGeocode2Response", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class ReverseGeocode2Response {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.QueryResult ReverseResult;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetResultFields", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetResultFieldsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetResultFieldsResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetResultFieldsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields ResultFieldsInfo;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAddressFields", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetAddressFieldsRequest {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAddressFieldsResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetAddressFieldsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields FieldsInfo;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReverseGeocode", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class ReverseGeocodeRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Point Location;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public bool ReturnIntersection;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=2)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReverseGeocodeResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class ReverseGeocodeResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet ReverseResult;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDefaultInputFieldMapping", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetDefaultInputFieldMappingRequest {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDefaultInputFieldMappingResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetDefaultInputFieldMappingResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet DefaultMapping;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCandidateFields", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetCandidateFieldsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCandidateFieldsResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetCandidateFieldsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields CandidateFieldsInfo;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetIntersectionCandidateFields", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetIntersectionCandidateFieldsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetIntersectionCandidateFieldsResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetIntersectionCandidateFieldsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields CandidateIntersectionFieldsInfo;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="FindAddressCandidates", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class FindAddressCandidatesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="FindAddressCandidatesResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class FindAddressCandidatesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.RecordSet Results;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSingleLineAddressField", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetSingleLineAddressFieldRequest {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSingleLineAddressFieldResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetSingleLineAddressFieldResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Field SingleLineAddressField;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="FindAddressCandidates2", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class FindAddressCandidates2Request {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=2)]
        public string strOutFields;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=3)]
        public CYNONOR.AddressValidation.EsriNALocatorService.QueryResultOptions QueryResultOptions;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="FindAddressCandidates2Response", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class FindAddressCandidates2Response {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.QueryResult Result;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="StandardizeAddress", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class StandardizeAddressRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="StandardizeAddressResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class StandardizeAddressResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet StandardizedAddress;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetLocatorProperties", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetLocatorPropertiesRequest {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetLocatorPropertiesResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetLocatorPropertiesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Props;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GeocodeAddress", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GeocodeAddressRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GeocodeAddressResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GeocodeAddressResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Result;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetStandardizedIntersectionFields", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetStandardizedIntersectionFieldsRequest {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetStandardizedIntersectionFieldsResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetStandardizedIntersectionFieldsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields StandardizedFieldsInfo;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetStandardizedFields", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetStandardizedFieldsRequest {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetStandardizedFieldsResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetStandardizedFieldsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields StandardizedFieldsInfo;
    }
}
