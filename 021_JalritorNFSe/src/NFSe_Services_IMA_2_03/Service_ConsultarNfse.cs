using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_IMA_2_03
{
    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(TypeName = "ConsultarNfseRpsEnvio", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public class ConsultarNfsePorRpsConsultarNfseRpsEnvio
    {
        private tcIdentificacaoRps identificacaoRpsField;
        private tcIdentificacaoPrestador prestadorField;
        private SignatureType signatureField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoRps IdentificacaoRps
        {
            get
            {
                return this.identificacaoRpsField;
            }
            set
            {
                this.identificacaoRpsField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestador Prestador
        {
            get
            {
                return this.prestadorField;
            }
            set
            {
                this.prestadorField = value;
            }
        }

        [XmlElementAttribute(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature
        {
            get
            {
                return this.signatureField;
            }
            set
            {
                this.signatureField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcIdentificacaoRps
    {
        private string numeroField;

        private string serieField;

        private sbyte tipoField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified, DataType = "nonNegativeInteger")]
        public string Numero
        {
            get
            {
                return this.numeroField;
            }
            set
            {
                this.numeroField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Serie
        {
            get
            {
                return this.serieField;
            }
            set
            {
                this.serieField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public sbyte Tipo
        {
            get
            {
                return this.tipoField;
            }
            set
            {
                this.tipoField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcCompNfse
    {
        private tcNfse nfseField;

        private tcCancelamentoNfse nfseCancelamentoField;

        private tcSubstituicaoNfse nfseSubstituicaoField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcNfse Nfse
        {
            get
            {
                return this.nfseField;
            }
            set
            {
                this.nfseField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcCancelamentoNfse NfseCancelamento
        {
            get
            {
                return this.nfseCancelamentoField;
            }
            set
            {
                this.nfseCancelamentoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcSubstituicaoNfse NfseSubstituicao
        {
            get
            {
                return this.nfseSubstituicaoField;
            }
            set
            {
                this.nfseSubstituicaoField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcInfNfse
    {
        private string numeroField;

        private string codigoVerificacaoField;

        private System.DateTime dataEmissaoField;

        private string nfseSubstituidaField;

        private string outrasInformacoesField;

        private tcValoresNfse valoresNfseField;

        private decimal valorCreditoField;

        private bool valorCreditoFieldSpecified;

        private tcDadosPrestador prestadorServicoField;

        private tcIdentificacaoOrgaoGerador orgaoGeradorField;

        private tcDeclaracaoPrestacaoServico declaracaoPrestacaoServicoField;

        private string idField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified, DataType = "nonNegativeInteger")]
        public string Numero
        {
            get
            {
                return this.numeroField;
            }
            set
            {
                this.numeroField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string CodigoVerificacao
        {
            get
            {
                return this.codigoVerificacaoField;
            }
            set
            {
                this.codigoVerificacaoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public System.DateTime DataEmissao
        {
            get
            {
                return this.dataEmissaoField;
            }
            set
            {
                this.dataEmissaoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified, DataType = "nonNegativeInteger")]
        public string NfseSubstituida
        {
            get
            {
                return this.nfseSubstituidaField;
            }
            set
            {
                this.nfseSubstituidaField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string OutrasInformacoes
        {
            get
            {
                return this.outrasInformacoesField;
            }
            set
            {
                this.outrasInformacoesField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcValoresNfse ValoresNfse
        {
            get
            {
                return this.valoresNfseField;
            }
            set
            {
                this.valoresNfseField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorCredito
        {
            get
            {
                return this.valorCreditoField;
            }
            set
            {
                this.valorCreditoField = value;
            }
        }

        [XmlIgnoreAttribute()]
        public bool ValorCreditoSpecified
        {
            get
            {
                return this.valorCreditoFieldSpecified;
            }
            set
            {
                this.valorCreditoFieldSpecified = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcDadosPrestador PrestadorServico
        {
            get
            {
                return this.prestadorServicoField;
            }
            set
            {
                this.prestadorServicoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoOrgaoGerador OrgaoGerador
        {
            get
            {
                return this.orgaoGeradorField;
            }
            set
            {
                this.orgaoGeradorField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcDeclaracaoPrestacaoServico DeclaracaoPrestacaoServico
        {
            get
            {
                return this.declaracaoPrestacaoServicoField;
            }
            set
            {
                this.declaracaoPrestacaoServicoField = value;
            }
        }

        [XmlAttributeAttribute()]
        public string Id
        {
            get
            {
                return this.idField;
            }
            set
            {
                this.idField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcValoresNfse
    {
        private decimal baseCalculoField;

        private bool baseCalculoFieldSpecified;

        private decimal aliquotaField;

        private bool aliquotaFieldSpecified;

        private decimal valorIssField;

        private bool valorIssFieldSpecified;

        private decimal valorLiquidoNfseField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public decimal BaseCalculo
        {
            get
            {
                return this.baseCalculoField;
            }
            set
            {
                this.baseCalculoField = value;
            }
        }

        [XmlIgnoreAttribute()]
        public bool BaseCalculoSpecified
        {
            get
            {
                return this.baseCalculoFieldSpecified;
            }
            set
            {
                this.baseCalculoFieldSpecified = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public decimal Aliquota
        {
            get
            {
                return this.aliquotaField;
            }
            set
            {
                this.aliquotaField = value;
            }
        }

        [XmlIgnoreAttribute()]
        public bool AliquotaSpecified
        {
            get
            {
                return this.aliquotaFieldSpecified;
            }
            set
            {
                this.aliquotaFieldSpecified = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorIss
        {
            get
            {
                return this.valorIssField;
            }
            set
            {
                this.valorIssField = value;
            }
        }

        [XmlIgnoreAttribute()]
        public bool ValorIssSpecified
        {
            get
            {
                return this.valorIssFieldSpecified;
            }
            set
            {
                this.valorIssFieldSpecified = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorLiquidoNfse
        {
            get
            {
                return this.valorLiquidoNfseField;
            }
            set
            {
                this.valorLiquidoNfseField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcDadosPrestador
    {
        private tcIdentificacaoPrestador identificacaoPrestadorField;

        private string razaoSocialField;

        private string nomeFantasiaField;

        private tcEndereco enderecoField;

        private tcContato contatoField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestador IdentificacaoPrestador
        {
            get
            {
                return this.identificacaoPrestadorField;
            }
            set
            {
                this.identificacaoPrestadorField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string RazaoSocial
        {
            get
            {
                return this.razaoSocialField;
            }
            set
            {
                this.razaoSocialField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string NomeFantasia
        {
            get
            {
                return this.nomeFantasiaField;
            }
            set
            {
                this.nomeFantasiaField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcEndereco Endereco
        {
            get
            {
                return this.enderecoField;
            }
            set
            {
                this.enderecoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcContato Contato
        {
            get
            {
                return this.contatoField;
            }
            set
            {
                this.contatoField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcIdentificacaoPrestador
    {
        private tcCpfCnpj cpfCnpjField;

        private string inscricaoMunicipalField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public tcCpfCnpj CpfCnpj
        {
            get
            {
                return this.cpfCnpjField;
            }
            set
            {
                this.cpfCnpjField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipal
        {
            get
            {
                return this.inscricaoMunicipalField;
            }
            set
            {
                this.inscricaoMunicipalField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcCpfCnpj
    {
        private string cpfField;

        private string cnpjField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Cpf
        {
            get
            {
                return this.cpfField;
            }
            set
            {
                this.cpfField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Cnpj
        {
            get
            {
                return this.cnpjField;
            }
            set
            {
                this.cnpjField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcEndereco
    {
        private string enderecoField;

        private string numeroField;

        private string complementoField;

        private string bairroField;

        private int codigoMunicipioField;

        private bool codigoMunicipioFieldSpecified;

        private string ufField;

        private string codigoPaisField;

        private string cepField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Endereco
        {
            get
            {
                return this.enderecoField;
            }
            set
            {
                this.enderecoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Numero
        {
            get
            {
                return this.numeroField;
            }
            set
            {
                this.numeroField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Complemento
        {
            get
            {
                return this.complementoField;
            }
            set
            {
                this.complementoField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Bairro
        {
            get
            {
                return this.bairroField;
            }
            set
            {
                this.bairroField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public int CodigoMunicipio
        {
            get
            {
                return this.codigoMunicipioField;
            }
            set
            {
                this.codigoMunicipioField = value;
            }
        }

        [XmlIgnoreAttribute()]
        public bool CodigoMunicipioSpecified
        {
            get
            {
                return this.codigoMunicipioFieldSpecified;
            }
            set
            {
                this.codigoMunicipioFieldSpecified = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Uf
        {
            get
            {
                return this.ufField;
            }
            set
            {
                this.ufField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string CodigoPais
        {
            get
            {
                return this.codigoPaisField;
            }
            set
            {
                this.codigoPaisField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Cep
        {
            get
            {
                return this.cepField;
            }
            set
            {
                this.cepField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Xml", "4.8.9032.0")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public class tcContato
    {
        private string telefoneField;

        private string emailField;

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Telefone
        {
            get
            {
                return this.telefoneField;
            }
            set
            {
                this.telefoneField = value;
            }
        }

        [XmlElementAttribute(Form = XmlSchemaForm.Unqualified)]
        public string Email
        {
            get
            {
                return this.emailField;
            }
            set
            {
                this.emailField = value;
            }
        }
    }
}
