using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.EnviarLoteRpsEnvio {


    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcRetencoes {

        private decimal vlCofinsField;

        private bool vlCofinsFieldSpecified;

        private decimal vlCsllField;

        private bool vlCsllFieldSpecified;

        private decimal vlInssField;

        private bool vlInssFieldSpecified;

        private decimal vlIrrfField;

        private bool vlIrrfFieldSpecified;

        private decimal vlPisField;

        private bool vlPisFieldSpecified;

        private decimal vlIssField;

        private bool vlIssFieldSpecified;

        private decimal vlAliquotaCofinsField;

        private bool vlAliquotaCofinsFieldSpecified;

        private decimal vlAliquotaCsllField;

        private bool vlAliquotaCsllFieldSpecified;

        private decimal vlAliquotaInssField;

        private bool vlAliquotaInssFieldSpecified;

        private decimal vlAliquotaIrrfField;

        private bool vlAliquotaIrrfFieldSpecified;

        private decimal vlAliquotaPisField;

        private bool vlAliquotaPisFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlCofins {
            get {
                return this.vlCofinsField;
            }
            set {
                this.vlCofinsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlCofinsSpecified {
            get {
                return this.vlCofinsFieldSpecified;
            }
            set {
                this.vlCofinsFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlCsll {
            get {
                return this.vlCsllField;
            }
            set {
                this.vlCsllField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlCsllSpecified {
            get {
                return this.vlCsllFieldSpecified;
            }
            set {
                this.vlCsllFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlInss {
            get {
                return this.vlInssField;
            }
            set {
                this.vlInssField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlInssSpecified {
            get {
                return this.vlInssFieldSpecified;
            }
            set {
                this.vlInssFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlIrrf {
            get {
                return this.vlIrrfField;
            }
            set {
                this.vlIrrfField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlIrrfSpecified {
            get {
                return this.vlIrrfFieldSpecified;
            }
            set {
                this.vlIrrfFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlPis {
            get {
                return this.vlPisField;
            }
            set {
                this.vlPisField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlPisSpecified {
            get {
                return this.vlPisFieldSpecified;
            }
            set {
                this.vlPisFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlIss
        {
            get
            {
                return this.vlIssField;
            }
            set
            {
                this.vlIssField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlIssSpecified
        {
            get
            {
                return this.vlIssFieldSpecified;
            }
            set
            {
                this.vlIssFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlAliquotaCofins {
            get {
                return this.vlAliquotaCofinsField;
            }
            set {
                this.vlAliquotaCofinsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlAliquotaCofinsSpecified {
            get {
                return this.vlAliquotaCofinsFieldSpecified;
            }
            set {
                this.vlAliquotaCofinsFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlAliquotaCsll {
            get {
                return this.vlAliquotaCsllField;
            }
            set {
                this.vlAliquotaCsllField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlAliquotaCsllSpecified {
            get {
                return this.vlAliquotaCsllFieldSpecified;
            }
            set {
                this.vlAliquotaCsllFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlAliquotaInss {
            get {
                return this.vlAliquotaInssField;
            }
            set {
                this.vlAliquotaInssField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlAliquotaInssSpecified {
            get {
                return this.vlAliquotaInssFieldSpecified;
            }
            set {
                this.vlAliquotaInssFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlAliquotaIrrf {
            get {
                return this.vlAliquotaIrrfField;
            }
            set {
                this.vlAliquotaIrrfField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlAliquotaIrrfSpecified {
            get {
                return this.vlAliquotaIrrfFieldSpecified;
            }
            set {
                this.vlAliquotaIrrfFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlAliquotaPis {
            get {
                return this.vlAliquotaPisField;
            }
            set {
                this.vlAliquotaPisField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vlAliquotaPisSpecified {
            get {
                return this.vlAliquotaPisFieldSpecified;
            }
            set {
                this.vlAliquotaPisFieldSpecified = value;
            }
        }
    }
}
