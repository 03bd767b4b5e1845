namespace CYNONOR.AddressValidation.ServiceObjects {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://www.serviceobjects.com/", ConfigurationName="ServiceObjects.DOTSValidateCanadaSoap")]
    public interface DOTSValidateCanadaSoap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.serviceobjects.com/ValidateCanadianAddress", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CYNONOR.AddressValidation.ServiceObjects.Address ValidateCanadianAddress(string Address, string Municipality, string Province, string PostalCode, string LicenseKey);
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.serviceobjects.com/")]
    public partial class Address : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string address1Field;
        
        private string addressNumberFragmentField;
        
        private string streetNameFragmentField;
        
        private string streetTypeFragmentField;
        
        private string directionalCodeFragmentField;
        
        private string unitTypeFragmentField;
        
        private string unitNumberFragmentField;
        
        private string municipalityField;
        
        private string provinceField;
        
        private string postalCodeField;
        
        private Error errorField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string Address1 {
            get {
                return this.address1Field;
            }
            set {
                this.address1Field = value;
                this.RaisePropertyChanged("Address1");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string AddressNumberFragment {
            get {
                return this.addressNumberFragmentField;
            }
            set {
                this.addressNumberFragmentField = value;
                this.RaisePropertyChanged("AddressNumberFragment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string StreetNameFragment {
            get {
                return this.streetNameFragmentField;
            }
            set {
                this.streetNameFragmentField = value;
                this.RaisePropertyChanged("StreetNameFragment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string StreetTypeFragment {
            get {
                return this.streetTypeFragmentField;
            }
            set {
                this.streetTypeFragmentField = value;
                this.RaisePropertyChanged("StreetTypeFragment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string DirectionalCodeFragment {
            get {
                return this.directionalCodeFragmentField;
            }
            set {
                this.directionalCodeFragmentField = value;
                this.RaisePropertyChanged("DirectionalCodeFragment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string UnitTypeFragment {
            get {
                return this.unitTypeFragmentField;
            }
            set {
                this.unitTypeFragmentField = value;
                this.RaisePropertyChanged("UnitTypeFragment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string UnitNumberFragment {
            get {
                return this.unitNumberFragmentField;
            }
            set {
                this.unitNumberFragmentField = value;
                this.RaisePropertyChanged("UnitNumberFragment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string Municipality {
            get {
                return this.municipalityField;
            }
            set {
                this.municipalityField = value;
                this.RaisePropertyChanged("Municipality");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string Province {
            get {
                return this.provinceField;
            }
            set {
                this.provinceField = value;
                this.RaisePropertyChanged("Province");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string PostalCode {
            get {
                return this.postalCodeField;
            }
            set {
                this.postalCodeField = value;
                this.RaisePropertyChanged("PostalCode");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public Error Error {
            get {
                return this.errorField;
            }
            set {
                this.errorField = value;
                this.RaisePropertyChanged("Error");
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
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.serviceobjects.com/")]
    public partial class Error : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string descField;
        
        private string numberField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string Desc {
            get {
                return this.descField;
            }
            set {
                this.descField = value;
                this.RaisePropertyChanged("Desc");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Number {
            get {
                return this.numberField;
            }
            set {
                this.numberField = value;
                this.RaisePropertyChanged("Number");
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
    public partial class DOTSValidateCanadaSoapClient : System.ServiceModel.ClientBase<CYNONOR.AddressValidation.ServiceObjects.DOTSValidateCanadaSoap>, CYNONOR.AddressValidation.ServiceObjects.DOTSValidateCanadaSoap {
        
        public DOTSValidateCanadaSoapClient() {
        }
        
        public DOTSValidateCanadaSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public DOTSValidateCanadaSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DOTSValidateCanadaSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DOTSValidateCanadaSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public CYNONOR.AddressValidation.ServiceObjects.Address ValidateCanadianAddress(string Address, string Municipality, string Province, string PostalCode, string LicenseKey) {
            return base.Channel.ValidateCanadianAddress(Address, Municipality, Province, PostalCode, LicenseKey);
        }
    }
}
