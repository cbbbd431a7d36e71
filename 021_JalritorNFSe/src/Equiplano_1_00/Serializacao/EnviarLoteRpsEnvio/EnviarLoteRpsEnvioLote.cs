using Jalritor.NFS_e.Entidade;
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.EnviarLoteRpsEnvio
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.equiplano.com.br/esnfs")]
    public class EnviarLoteRpsEnvioLote
    {

        private string nrLoteField;

        private string qtRpsField;

        private string nrVersaoXmlField;

        private tcPrestador prestadorField;

        private tcRps[] listaRpsField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "integer")]
        public string nrLote
        {
            get
            {
                return this.nrLoteField;
            }
            set
            {
                this.nrLoteField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "integer")]
        public string qtRps
        {
            get
            {
                return this.qtRpsField;
            }
            set
            {
                this.qtRpsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "integer")]
        public string nrVersaoXml
        {
            get
            {
                return this.nrVersaoXmlField;
            }
            set
            {
                this.nrVersaoXmlField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public tcPrestador prestador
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

        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Xml.Serialization.XmlArrayItemAttribute("rps", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)]
        public tcRps[] listaRps
        {
            get
            {
                return this.listaRpsField;
            }
            set
            {
                this.listaRpsField = value;
            }
        }
    }
}
