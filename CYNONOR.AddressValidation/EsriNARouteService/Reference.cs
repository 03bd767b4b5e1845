namespace CYNONOR.AddressValidation.EsriNARouteService {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0", ConfigurationName="EsriNARouteService.NAServerPort")]
    public interface NAServerPort {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/NAServerPort/GetSolverParameters", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/NAServerPort/GetSolverParametersResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersResponse GetSolverParameters(CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.esri.com/schemas/ArcGIS/10.0/NAServerPort/Solve", ReplyAction="http://www.esri.com/schemas/ArcGIS/10.0/NAServerPort/SolveResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.EsriNARouteService.SolveResponse Solve(CYNONOR.AddressValidation.EsriNARouteService.SolveRequest request);
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(NAServerRouteParams))]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public abstract partial class NAServerSolverParams : object, System.ComponentModel.INotifyPropertyChanged {
        
        private bool returnMapField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public bool ReturnMap {
            get {
                return this.returnMapField;
            }
            set {
                this.returnMapField = value;
                this.RaisePropertyChanged("ReturnMap");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class NAServerRouteParams : NAServerSolverParams {
        
        private bool returnDirectionsField;
        
        private NAServerLocations stopsField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public bool ReturnDirections {
            get {
                return this.returnDirectionsField;
            }
            set {
                this.returnDirectionsField = value;
                this.RaisePropertyChanged("ReturnDirections");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public NAServerLocations Stops {
            get {
                return this.stopsField;
            }
            set {
                this.stopsField = value;
                this.RaisePropertyChanged("Stops");
            }
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(NAServerPropertySets))]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public abstract partial class NAServerLocations : object, System.ComponentModel.INotifyPropertyChanged {
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class NAServerPropertySets : NAServerLocations {
        
        private PropertySet[] propertySetsField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=0)]
        public PropertySet[] PropertySets {
            get {
                return this.propertySetsField;
            }
            set {
                this.propertySetsField = value;
                this.RaisePropertyChanged("PropertySets");
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class PropertySet : object, System.ComponentModel.INotifyPropertyChanged {
        
        private PropertySetProperty[] propertyArrayField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=0)]
        public PropertySetProperty[] PropertyArray {
            get {
                return this.propertyArrayField;
            }
            set {
                this.propertyArrayField = value;
                this.RaisePropertyChanged("PropertyArray");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class PropertySetProperty : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string keyField;
        
        private object valueField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string Key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
                this.RaisePropertyChanged("Key");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public object Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
                this.RaisePropertyChanged("Value");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(NAServerRouteResults))]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public abstract partial class NAServerSolverResults : object, System.ComponentModel.INotifyPropertyChanged {
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class NAServerRouteResults : NAServerSolverResults {
        
        private NAStreetDirections[] directionsField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=0)]
        public NAStreetDirections[] Directions {
            get {
                return this.directionsField;
            }
            set {
                this.directionsField = value;
                this.RaisePropertyChanged("Directions");
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class NAStreetDirections : object, System.ComponentModel.INotifyPropertyChanged {
        
        private NAStreetDirection summaryField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public NAStreetDirection Summary {
            get {
                return this.summaryField;
            }
            set {
                this.summaryField = value;
                this.RaisePropertyChanged("Summary");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.esri.com/schemas/ArcGIS/10.0")]
    public partial class NAStreetDirection : object, System.ComponentModel.INotifyPropertyChanged {
        
        private double cumulativeLengthField;
        
        private double driveTimeField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public double CumulativeLength {
            get {
                return this.cumulativeLengthField;
            }
            set {
                this.cumulativeLengthField = value;
                this.RaisePropertyChanged("CumulativeLength");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public double DriveTime {
            get {
                return this.driveTimeField;
            }
            set {
                this.driveTimeField = value;
                this.RaisePropertyChanged("DriveTime");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSolverParameters", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetSolverParametersRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public string NALayerName;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSolverParametersResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class GetSolverParametersResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNARouteService.NAServerSolverParams Result;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="Solve", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class SolveRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNARouteService.NAServerSolverParams SolverParams;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SolveResponse", WrapperNamespace="http://www.esri.com/schemas/ArcGIS/10.0", IsWrapped=true)]
    public partial class SolveResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public CYNONOR.AddressValidation.EsriNARouteService.NAServerSolverResults Result;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NAServerPortClient : System.ServiceModel.ClientBase<CYNONOR.AddressValidation.EsriNARouteService.NAServerPort>, CYNONOR.AddressValidation.EsriNARouteService.NAServerPort {
        
        public NAServerPortClient() {
        }
        
        public NAServerPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NAServerPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NAServerPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NAServerPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersResponse CYNONOR.AddressValidation.EsriNARouteService.NAServerPort.GetSolverParameters(CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersRequest request) {
            return base.Channel.GetSolverParameters(request);
        }
        
        public CYNONOR.AddressValidation.EsriNARouteService.NAServerSolverParams GetSolverParameters(string NALayerName) {
            CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersRequest inValue = new CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersRequest();
            inValue.NALayerName = NALayerName;
            CYNONOR.AddressValidation.EsriNARouteService.GetSolverParametersResponse retVal = ((CYNONOR.AddressValidation.EsriNARouteService.NAServerPort)(this)).GetSolverParameters(inValue);
            return retVal.Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CYNONOR.AddressValidation.EsriNARouteService.SolveResponse CYNONOR.AddressValidation.EsriNARouteService.NAServerPort.Solve(CYNONOR.AddressValidation.EsriNARouteService.SolveRequest request) {
            return base.Channel.Solve(request);
        }
        
        public CYNONOR.AddressValidation.EsriNARouteService.NAServerSolverResults Solve(CYNONOR.AddressValidation.EsriNARouteService.NAServerSolverParams SolverParams) {
            CYNONOR.AddressValidation.EsriNARouteService.SolveRequest inValue = new CYNONOR.AddressValidation.EsriNARouteService.SolveRequest();
            inValue.SolverParams = SolverParams;
            CYNONOR.AddressValidation.EsriNARouteService.SolveResponse retVal = ((CYNONOR.AddressValidation.EsriNARouteService.NAServerPort)(this)).Solve(inValue);
            return retVal.Result;
        }
    }
}
