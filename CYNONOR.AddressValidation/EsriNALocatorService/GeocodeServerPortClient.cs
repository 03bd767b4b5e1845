namespace CYNONOR.AddressValidation.EsriNALocatorService {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Xml.Serialization;
    using System.ServiceModel;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class GeocodeServerPortClient : System.ServiceModel.ClientBase<CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort>, CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort {
        
        public GeocodeServerPortClient() {
        }
        
        public GeocodeServerPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public GeocodeServerPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public GeocodeServerPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public GeocodeServerPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GeocodeAddresses(CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesRequest request) {
            return base.Channel.GeocodeAddresses(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.RecordSet GeocodeAddresses(CYNONOR.AddressValidation.EsriNALocatorService.RecordSet AddressTable, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet AddressFieldMapping, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesRequest();
            inValue.AddressTable = AddressTable;
            inValue.AddressFieldMapping = AddressFieldMapping;
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressesResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GeocodeAddresses(inValue);
            return retVal.ResultTable;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Response CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.ReverseGeocode2(CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Request request) {
            return base.Channel.ReverseGeocode2(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.QueryResult ReverseGeocode2(CYNONOR.AddressValidation.EsriNALocatorService.Point Location, bool ReturnIntersection, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods, CYNONOR.AddressValidation.EsriNALocatorService.QueryResultOptions QueryResultOptions) {
            CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Request inValue = new CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Request();
            inValue.Location = Location;
            inValue.ReturnIntersection = ReturnIntersection;
            inValue.PropMods = PropMods;
            inValue.QueryResultOptions = QueryResultOptions;
            CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocode2Response retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).ReverseGeocode2(inValue);
            return retVal.ReverseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetResultFields(CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsRequest request) {
            return base.Channel.GetResultFields(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields GetResultFields(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsRequest();
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.GetResultFieldsResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetResultFields(inValue);
            return retVal.ResultFieldsInfo;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetAddressFields(CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsRequest request) {
            return base.Channel.GetAddressFields(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields GetAddressFields() {
            CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsRequest();
            CYNONOR.AddressValidation.EsriNALocatorService.GetAddressFieldsResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetAddressFields(inValue);
            return retVal.FieldsInfo;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.ReverseGeocode(CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeRequest request) {
            return base.Channel.ReverseGeocode(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet ReverseGeocode(CYNONOR.AddressValidation.EsriNALocatorService.Point Location, bool ReturnIntersection, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeRequest();
            inValue.Location = Location;
            inValue.ReturnIntersection = ReturnIntersection;
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.ReverseGeocodeResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).ReverseGeocode(inValue);
            return retVal.ReverseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetDefaultInputFieldMapping(CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingRequest request) {
            return base.Channel.GetDefaultInputFieldMapping(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet GetDefaultInputFieldMapping() {
            CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingRequest();
            CYNONOR.AddressValidation.EsriNALocatorService.GetDefaultInputFieldMappingResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetDefaultInputFieldMapping(inValue);
            return retVal.DefaultMapping;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetCandidateFields(CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsRequest request) {
            return base.Channel.GetCandidateFields(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields GetCandidateFields(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsRequest();
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.GetCandidateFieldsResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetCandidateFields(inValue);
            return retVal.CandidateFieldsInfo;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetIntersectionCandidateFields(CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsRequest request) {
            return base.Channel.GetIntersectionCandidateFields(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields GetIntersectionCandidateFields(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsRequest();
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.GetIntersectionCandidateFieldsResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetIntersectionCandidateFields(inValue);
            return retVal.CandidateIntersectionFieldsInfo;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.FindAddressCandidates(CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesRequest request) {
            return base.Channel.FindAddressCandidates(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.RecordSet FindAddressCandidates(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesRequest();
            inValue.Address = Address;
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidatesResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).FindAddressCandidates(inValue);
            return retVal.Results;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetSingleLineAddressField(CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldRequest request) {
            return base.Channel.GetSingleLineAddressField(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Field GetSingleLineAddressField() {
            CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldRequest();
            CYNONOR.AddressValidation.EsriNALocatorService.GetSingleLineAddressFieldResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetSingleLineAddressField(inValue);
            return retVal.SingleLineAddressField;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Response CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.FindAddressCandidates2(CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Request request) {
            return base.Channel.FindAddressCandidates2(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.QueryResult FindAddressCandidates2(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods, string strOutFields, CYNONOR.AddressValidation.EsriNALocatorService.QueryResultOptions QueryResultOptions) {
            CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Request inValue = new CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Request();
            inValue.Address = Address;
            inValue.PropMods = PropMods;
            inValue.strOutFields = strOutFields;
            inValue.QueryResultOptions = QueryResultOptions;
            CYNONOR.AddressValidation.EsriNALocatorService.FindAddressCandidates2Response retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).FindAddressCandidates2(inValue);
            return retVal.Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.StandardizeAddress(CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressRequest request) {
            return base.Channel.StandardizeAddress(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet StandardizeAddress(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressRequest();
            inValue.Address = Address;
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.StandardizeAddressResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).StandardizeAddress(inValue);
            return retVal.StandardizedAddress;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetLocatorProperties(CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesRequest request) {
            return base.Channel.GetLocatorProperties(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet GetLocatorProperties() {
            CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesRequest();
            CYNONOR.AddressValidation.EsriNALocatorService.GetLocatorPropertiesResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetLocatorProperties(inValue);
            return retVal.Props;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GeocodeAddress(CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressRequest request) {
            return base.Channel.GeocodeAddress(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.PropertySet GeocodeAddress(CYNONOR.AddressValidation.EsriNALocatorService.PropertySet Address, CYNONOR.AddressValidation.EsriNALocatorService.PropertySet PropMods) {
            CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressRequest();
            inValue.Address = Address;
            inValue.PropMods = PropMods;
            CYNONOR.AddressValidation.EsriNALocatorService.GeocodeAddressResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GeocodeAddress(inValue);
            return retVal.Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetStandardizedIntersectionFields(CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsRequest request) {
            return base.Channel.GetStandardizedIntersectionFields(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields GetStandardizedIntersectionFields() {
            CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsRequest();
            CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedIntersectionFieldsResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetStandardizedIntersectionFields(inValue);
            return retVal.StandardizedFieldsInfo;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsResponse CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort.GetStandardizedFields(CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsRequest request) {
            return base.Channel.GetStandardizedFields(request);
        }
        
        public CYNONOR.AddressValidation.EsriNALocatorService.Fields GetStandardizedFields() {
            CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsRequest inValue = new CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsRequest();
            CYNONOR.AddressValidation.EsriNALocatorService.GetStandardizedFieldsResponse retVal = ((CYNONOR.AddressValidation.EsriNALocatorService.GeocodeServerPort)(this)).GetStandardizedFields(inValue);
            return retVal.StandardizedFieldsInfo;
        }
    }
}
