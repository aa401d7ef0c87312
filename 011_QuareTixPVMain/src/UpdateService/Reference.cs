namespace QuareTix.PV.Main.UpdateService {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="UpdateStatus", Namespace="http://schemas.datacontract.org/2004/07/LicenseManagement.Server")]
    public class UpdateStatus : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string databaseUrlField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string infoUrlField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private LicenseValidationCode licenseValidationCodeField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string licenseValidationParameterField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string messageField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool newDatabaseField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool newReleaseField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool newVersionField;

        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string releaseUrlField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string DatabaseUrl {
            get {
                return this.databaseUrlField;
            }
            set {
                if ((object.ReferenceEquals(this.databaseUrlField, value) != true)) {
                    this.databaseUrlField = value;
                    this.RaisePropertyChanged("DatabaseUrl");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string InfoUrl {
            get {
                return this.infoUrlField;
            }
            set {
                if ((object.ReferenceEquals(this.infoUrlField, value) != true)) {
                    this.infoUrlField = value;
                    this.RaisePropertyChanged("InfoUrl");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public LicenseValidationCode LicenseValidationCode {
            get {
                return this.licenseValidationCodeField;
            }
            set {
                if ((this.licenseValidationCodeField.Equals(value) != true)) {
                    this.licenseValidationCodeField = value;
                    this.RaisePropertyChanged("LicenseValidationCode");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string LicenseValidationParameter {
            get {
                return this.licenseValidationParameterField;
            }
            set {
                if ((object.ReferenceEquals(this.licenseValidationParameterField, value) != true)) {
                    this.licenseValidationParameterField = value;
                    this.RaisePropertyChanged("LicenseValidationParameter");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string Message {
            get {
                return this.messageField;
            }
            set {
                if ((object.ReferenceEquals(this.messageField, value) != true)) {
                    this.messageField = value;
                    this.RaisePropertyChanged("Message");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool NewDatabase {
            get {
                return this.newDatabaseField;
            }
            set {
                if ((this.newDatabaseField.Equals(value) != true)) {
                    this.newDatabaseField = value;
                    this.RaisePropertyChanged("NewDatabase");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool NewRelease {
            get {
                return this.newReleaseField;
            }
            set {
                if ((this.newReleaseField.Equals(value) != true)) {
                    this.newReleaseField = value;
                    this.RaisePropertyChanged("NewRelease");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool NewVersion {
            get {
                return this.newVersionField;
            }
            set {
                if ((this.newVersionField.Equals(value) != true)) {
                    this.newVersionField = value;
                    this.RaisePropertyChanged("NewVersion");
                }
            }
        }

        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ReleaseUrl {
            get {
                return this.releaseUrlField;
            }
            set {
                if ((object.ReferenceEquals(this.releaseUrlField, value) != true)) {
                    this.releaseUrlField = value;
                    this.RaisePropertyChanged("ReleaseUrl");
                }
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

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class UpdateServiceClient : System.ServiceModel.ClientBase<IUpdateService>, IUpdateService {
        
        public UpdateServiceClient() {
        }
        
        public UpdateServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public UpdateServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public UpdateServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public UpdateServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public UpdateStatus CheckUpdatesAvaibility(string serialNumber, string hash, string programmVersion, string programName, string databaseVersion, int databaseUnixDate, string language) {
            return base.Channel.CheckUpdatesAvaibility(serialNumber, hash, programmVersion, programName, databaseVersion, databaseUnixDate, language);
        }

        public bool IsSerialNumberInDb(string serialNumber) {
            return base.Channel.IsSerialNumberInDb(serialNumber);
        }

        public string GetVersion() {
            return base.Channel.GetVersion();
        }
    }
}
