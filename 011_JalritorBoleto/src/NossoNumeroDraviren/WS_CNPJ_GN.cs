namespace Jalritor.Boleto.NossoNumeroDraviren {
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="InfNossoNumero", Namespace="KB_GEO16_Homolog_Full", ItemName="InfNossoNumeroItem")]
    public class InfNossoNumero : System.Collections.Generic.List<InfNossoNumero.InfNossoNumeroItem> {
        
        [System.SerializableAttribute()]
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
        [System.Runtime.Serialization.DataContractAttribute(Name="InfNossoNumero.InfNossoNumeroItem", Namespace="KB_GEO16_Homolog_Full")]
        public class InfNossoNumeroItem : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
            
            [System.NonSerializedAttribute()]
            private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
            
            private string cNPJEmissorField;
            
            private int numeroNotaField;
            
            private short parcelaField;
            
            private string nossoNumeroField;
            
            private string mensagemRetornoField;
            
            public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
                get {
                    return this.extensionDataField;
                }
                set {
                    this.extensionDataField = value;
                }
            }
            
            [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true, EmitDefaultValue=false)]
            public string CNPJEmissor {
                get {
                    return this.cNPJEmissorField;
                }
                set {
                    if ((object.ReferenceEquals(this.cNPJEmissorField, value) != true)) {
                        this.cNPJEmissorField = value;
                        this.RaisePropertyChanged("CNPJEmissor");
                    }
                }
            }
            
            [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
            public int NumeroNota {
                get {
                    return this.numeroNotaField;
                }
                set {
                    if ((this.numeroNotaField.Equals(value) != true)) {
                        this.numeroNotaField = value;
                        this.RaisePropertyChanged("NumeroNota");
                    }
                }
            }
            
            [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
            public short Parcela {
                get {
                    return this.parcelaField;
                }
                set {
                    if ((this.parcelaField.Equals(value) != true)) {
                        this.parcelaField = value;
                        this.RaisePropertyChanged("Parcela");
                    }
                }
            }
            
            [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true, EmitDefaultValue=false, Order=3)]
            public string NossoNumero {
                get {
                    return this.nossoNumeroField;
                }
                set {
                    if ((object.ReferenceEquals(this.nossoNumeroField, value) != true)) {
                        this.nossoNumeroField = value;
                        this.RaisePropertyChanged("NossoNumero");
                    }
                }
            }
            
            [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true, EmitDefaultValue=false, Order=4)]
            public string MensagemRetorno {
                get {
                    return this.mensagemRetornoField;
                }
                set {
                    if ((object.ReferenceEquals(this.mensagemRetornoField, value) != true)) {
                        this.mensagemRetornoField = value;
                        this.RaisePropertyChanged("MensagemRetorno");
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
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="KB_GEO16_Homolog_Full")]
    public class ExecuteResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public Messages Message;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string Erro;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public Jalritor.Boleto.NossoNumeroDraviren.InfNossoNumero Infnossonumero;
        
        public ExecuteResponseBody() {
        }
        
        public ExecuteResponseBody(Jalritor.Boleto.NossoNumeroDraviren.Messages Message, string Erro, Jalritor.Boleto.NossoNumeroDraviren.InfNossoNumero Infnossonumero) {
            this.Message = Message;
            this.Erro = Erro;
            this.Infnossonumero = Infnossonumero;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class WSNossoNumeroSoapPortClient : System.ServiceModel.ClientBase<Jalritor.Boleto.NossoNumeroDraviren.WSNossoNumeroSoapPort>, Jalritor.Boleto.NossoNumeroDraviren.WSNossoNumeroSoapPort {
        
        public WSNossoNumeroSoapPortClient() {
        }
        
        public WSNossoNumeroSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public WSNossoNumeroSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public WSNossoNumeroSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public WSNossoNumeroSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.Boleto.NossoNumeroDraviren.ExecuteResponse Jalritor.Boleto.NossoNumeroDraviren.WSNossoNumeroSoapPort.Execute(Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public Jalritor.Boleto.NossoNumeroDraviren.Messages Execute(string Usuario, string Senha, string Cnpjemissor, string Operacao, int Numeronota, short Quantparcelas, out string Erro, out Jalritor.Boleto.NossoNumeroDraviren.InfNossoNumero Infnossonumero) {
            Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequest inValue = new Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequest();
            inValue.Body = new Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequestBody();
            inValue.Body.Usuario = Usuario;
            inValue.Body.Senha = Senha;
            inValue.Body.Cnpjemissor = Cnpjemissor;
            inValue.Body.Operacao = Operacao;
            inValue.Body.Numeronota = Numeronota;
            inValue.Body.Quantparcelas = Quantparcelas;
            Jalritor.Boleto.NossoNumeroDraviren.ExecuteResponse retVal = ((Jalritor.Boleto.NossoNumeroDraviren.WSNossoNumeroSoapPort)(this)).Execute(inValue);
            Erro = retVal.Body.Erro;
            Infnossonumero = retVal.Body.Infnossonumero;
            return retVal.Body.Message;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.Boleto.NossoNumeroDraviren.ExecuteResponse> Jalritor.Boleto.NossoNumeroDraviren.WSNossoNumeroSoapPort.ExecuteAsync(Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.Boleto.NossoNumeroDraviren.ExecuteResponse> ExecuteAsync(string Usuario, string Senha, string Cnpjemissor, string Operacao, int Numeronota, short Quantparcelas) {
            Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequest inValue = new Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequest();
            inValue.Body = new Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequestBody();
            inValue.Body.Usuario = Usuario;
            inValue.Body.Senha = Senha;
            inValue.Body.Cnpjemissor = Cnpjemissor;
            inValue.Body.Operacao = Operacao;
            inValue.Body.Numeronota = Numeronota;
            inValue.Body.Quantparcelas = Quantparcelas;
            return ((Jalritor.Boleto.NossoNumeroDraviren.WSNossoNumeroSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
