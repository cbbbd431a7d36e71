using System;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.EnviarLoteRpsEnvio
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public class tcPrestador
    {

        private string nrCnpjField;

        private string nrInscricaoMunicipalField;

        private int isOptanteSimplesNacionalField;

        private string idEntidadeField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string nrCnpj
        {
            get
            {
                return this.nrCnpjField;
            }
            set
            {
                this.nrCnpjField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "integer")]
        public string nrInscricaoMunicipal
        {
            get
            {
                return this.nrInscricaoMunicipalField;
            }
            set
            {
                this.nrInscricaoMunicipalField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int isOptanteSimplesNacional
        {
            get
            {
                return this.isOptanteSimplesNacionalField;
            }
            set
            {
                this.isOptanteSimplesNacionalField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "integer")]
        public string idEntidade
        {
            get
            {
                return this.idEntidadeField;
            }
            set
            {
                this.idEntidadeField = value;
            }
        }
    }
}
