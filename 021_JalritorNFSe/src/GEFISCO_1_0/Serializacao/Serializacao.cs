/*
 * Holds the data of one note, with its tomador and line items, as plain read-write objects that
 * XmlSerializer fills from XML and writes back to XML. The top-level class carries the note's
 * identifiers, dates, status texts, totals, retained amounts and ten observation slots. It links
 * to a tomador object and an items object, and a separate class holds the fields of a single item.
 * Each class is tied to the same XML namespace through XmlTypeAttribute with AnonymousType set, so
 * each public property becomes an element of that name. None of the classes computes or checks
 * anything, and the warning for missing XML documentation on public members is turned off here and
 * restored at the end of the file.
 */
#pragma warning disable 1591

namespace Jalritor.NFS_e.GEFISCO_1_0.Serializacao {
    
    
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org")]
    public partial class LeRPSeGravaNotaTNotaNota {
        
        /// <summary>
        /// Text fields start as null and stay null when the XML being read has no matching element,
        /// so callers must check them before use.
        /// </summary>
        private string sRetornoField;
        
        private string sContribuinteField;
        
        /// <summary>
        /// This value is kept as text even though the note carries numbers elsewhere, so leading
        /// zeros or any other content go in and come out unchanged.
        /// </summary>
        private string iReciboField;
        
        /// <summary>
        /// Dates are plain strings here, so the serializer copies the text without parsing or
        /// reformatting it. Any conversion to DateTime happens in the caller, and a bad date fails
        /// there rather than while reading the XML.
        /// </summary>
        private string dDataReciboField;
        
        private string iNotaField;
        
        private string sSerieField;
        
        /// <summary>
        /// Like dDataReciboField, the issue date is kept as unparsed text.
        /// </summary>
        private string dDataEmissaoField;
        
        private string sCodigoVerificadorField;
        
        private string sSituacaoField;
        
        private string sStField;
        
        private string sTributacaoField;
        
        /// <summary>
        /// Decimal fields are 0 when the element is missing, so after reading, a missing amount
        /// cannot be told apart from a real zero. The element text must be an XML decimal such as
        /// 1234.56 with a dot, or deserialization fails.
        /// </summary>
        private decimal nValorTotalField;
        
        private decimal nValorIssField;
        
        private decimal nValorBaseCalculoField;
        
        /// <summary>
        /// Nested element mapped to the tomador class below. It is null when the XML has no such
        /// element, so code reading tTomador.sNomeTomador needs a null check first.
        /// </summary>
        private LeRPSeGravaNotaTNotaNotaTTomador tTomadorField;
        
        /// <summary>
        /// Because this is a non-nullable int, a missing element reads as 0 and non-integer text
        /// makes deserialization fail. Nothing in this class ties the value to the number of
        /// entries under tItens.
        /// </summary>
        private int iLinhasField;
        
        private decimal nIrAliquotaField;
        
        private decimal nIrValorField;
        
        private decimal nPisPasepField;
        
        private decimal nCofinsField;
        
        private decimal nInssField;
        
        private decimal nCsllField;
        
        /// <summary>
        /// Nested items element, which is null when absent in the XML being read.
        /// </summary>
        private LeRPSeGravaNotaTNotaNotaTItens tItensField;
        
        /// <summary>
        /// The ten observation slots are separate fields, each mapped to its own element,
        /// sObservacao1 through sObservacao10. One more slot would need a new field and property
        /// with the matching name.
        /// </summary>
        private string sObservacao1Field;
        
        private string sObservacao2Field;
        
        private string sObservacao3Field;
        
        private string sObservacao4Field;
        
        private string sObservacao5Field;
        
        private string sObservacao6Field;
        
        private string sObservacao7Field;
        
        private string sObservacao8Field;
        
        private string sObservacao9Field;
        
        private string sObservacao10Field;
        
        /// <summary>
        /// Every property forwards straight to its backing field without validation. The property
        /// name is the XML element name, so renaming a property changes the XML it reads and
        /// writes.
        /// </summary>
        public string sRetorno {
            get {
                return this.sRetornoField;
            }
            set {
                this.sRetornoField = value;
            }
        }
        
        public string sContribuinte {
            get {
                return this.sContribuinteField;
            }
            set {
                this.sContribuinteField = value;
            }
        }
        
        public string iRecibo {
            get {
                return this.iReciboField;
            }
            set {
                this.iReciboField = value;
            }
        }
        
        public string dDataRecibo {
            get {
                return this.dDataReciboField;
            }
            set {
                this.dDataReciboField = value;
            }
        }
        
        public string iNota {
            get {
                return this.iNotaField;
            }
            set {
                this.iNotaField = value;
            }
        }
        
        public string sSerie {
            get {
                return this.sSerieField;
            }
            set {
                this.sSerieField = value;
            }
        }
        
        public string dDataEmissao {
            get {
                return this.dDataEmissaoField;
            }
            set {
                this.dDataEmissaoField = value;
            }
        }
        
        public string sCodigoVerificador {
            get {
                return this.sCodigoVerificadorField;
            }
            set {
                this.sCodigoVerificadorField = value;
            }
        }
        
        public string sSituacao {
            get {
                return this.sSituacaoField;
            }
            set {
                this.sSituacaoField = value;
            }
        }
        
        public string sSt {
            get {
                return this.sStField;
            }
            set {
                this.sStField = value;
            }
        }
        
        public string sTributacao {
            get {
                return this.sTributacaoField;
            }
            set {
                this.sTributacaoField = value;
            }
        }
        
        /// <summary>
        /// Totals are stored exactly as set. Nothing here checks nValorTotal against
        /// nValorBaseCalculo, nValorIss or the item amounts.
        /// </summary>
        public decimal nValorTotal {
            get {
                return this.nValorTotalField;
            }
            set {
                this.nValorTotalField = value;
            }
        }
        
        public decimal nValorIss {
            get {
                return this.nValorIssField;
            }
            set {
                this.nValorIssField = value;
            }
        }
        
        public decimal nValorBaseCalculo {
            get {
                return this.nValorBaseCalculoField;
            }
            set {
                this.nValorBaseCalculoField = value;
            }
        }
        
        /// <summary>
        /// Setting this to null makes XmlSerializer leave the tomador element out when writing.
        /// </summary>
        public LeRPSeGravaNotaTNotaNotaTTomador tTomador {
            get {
                return this.tTomadorField;
            }
            set {
                this.tTomadorField = value;
            }
        }
        
        /// <summary>
        /// Any int is accepted, including zero and negative values.
        /// </summary>
        public int iLinhas {
            get {
                return this.iLinhasField;
            }
            set {
                this.iLinhasField = value;
            }
        }
        
        /// <summary>
        /// The rate and the amount are stored independently, and neither is computed from the other
        /// here.
        /// </summary>
        public decimal nIrAliquota {
            get {
                return this.nIrAliquotaField;
            }
            set {
                this.nIrAliquotaField = value;
            }
        }
        
        public decimal nIrValor {
            get {
                return this.nIrValorField;
            }
            set {
                this.nIrValorField = value;
            }
        }
        
        public decimal nPisPasep {
            get {
                return this.nPisPasepField;
            }
            set {
                this.nPisPasepField = value;
            }
        }
        
        public decimal nCofins {
            get {
                return this.nCofinsField;
            }
            set {
                this.nCofinsField = value;
            }
        }
        
        public decimal nInss {
            get {
                return this.nInssField;
            }
            set {
                this.nInssField = value;
            }
        }
        
        public decimal nCsll {
            get {
                return this.nCsllField;
            }
            set {
                this.nCsllField = value;
            }
        }
        
        public LeRPSeGravaNotaTNotaNotaTItens tItens {
            get {
                return this.tItensField;
            }
            set {
                this.tItensField = value;
            }
        }
        
        /// <summary>
        /// A null observation is left out of the written XML, while an empty string is written as
        /// an empty element.
        /// </summary>
        public string sObservacao1 {
            get {
                return this.sObservacao1Field;
            }
            set {
                this.sObservacao1Field = value;
            }
        }
        
        public string sObservacao2 {
            get {
                return this.sObservacao2Field;
            }
            set {
                this.sObservacao2Field = value;
            }
        }
        
        public string sObservacao3 {
            get {
                return this.sObservacao3Field;
            }
            set {
                this.sObservacao3Field = value;
            }
        }
        
        public string sObservacao4 {
            get {
                return this.sObservacao4Field;
            }
            set {
                this.sObservacao4Field = value;
            }
        }
        
        public string sObservacao5 {
            get {
                return this.sObservacao5Field;
            }
            set {
                this.sObservacao5Field = value;
            }
        }
        
        public string sObservacao6 {
            get {
                return this.sObservacao6Field;
            }
            set {
                this.sObservacao6Field = value;
            }
        }
        
        public string sObservacao7 {
            get {
                return this.sObservacao7Field;
            }
            set {
                this.sObservacao7Field = value;
            }
        }
        
        public string sObservacao8 {
            get {
                return this.sObservacao8Field;
            }
            set {
                this.sObservacao8Field = value;
            }
        }
        
        public string sObservacao9 {
            get {
                return this.sObservacao9Field;
            }
            set {
                this.sObservacao9Field = value;
            }
        }
        
        public string sObservacao10 {
            get {
                return this.sObservacao10Field;
            }
            set {
                this.sObservacao10Field = value;
            }
        }
    }
    
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org")]
    public partial class LeRPSeGravaNotaTNotaNotaTTomador {
        
        /// <summary>
        /// The document number is text, so punctuation and leading zeros in it are kept exactly as
        /// received.
        /// </summary>
        private string sCPFTomadorField;
        
        private string sNomeTomadorField;
        
        private string sCidadeTomadorField;
        
        private string sEnderecoTomadorField;
        
        private string sEmailTomadorField;
        
        /// <summary>
        /// No length or value check is made, so any string is stored.
        /// </summary>
        private string sUfTomadorField;
        
        /// <summary>
        /// No set of allowed values is enforced. Whatever text the XML carries ends up here.
        /// </summary>
        private string sTipoTomadorField;
        
        /// <summary>
        /// Like the note's properties, each tomador property passes straight to its field and gives
        /// its name to the XML element.
        /// </summary>
        public string sCPFTomador {
            get {
                return this.sCPFTomadorField;
            }
            set {
                this.sCPFTomadorField = value;
            }
        }
        
        public string sNomeTomador {
            get {
                return this.sNomeTomadorField;
            }
            set {
                this.sNomeTomadorField = value;
            }
        }
        
        public string sCidadeTomador {
            get {
                return this.sCidadeTomadorField;
            }
            set {
                this.sCidadeTomadorField = value;
            }
        }
        
        public string sEnderecoTomador {
            get {
                return this.sEnderecoTomadorField;
            }
            set {
                this.sEnderecoTomadorField = value;
            }
        }
        
        public string sEmailTomador {
            get {
                return this.sEmailTomadorField;
            }
            set {
                this.sEmailTomadorField = value;
            }
        }
        
        public string sUfTomador {
            get {
                return this.sUfTomadorField;
            }
            set {
                this.sUfTomadorField = value;
            }
        }
        
        public string sTipoTomador {
            get {
                return this.sTipoTomadorField;
            }
            set {
                this.sTipoTomadorField = value;
            }
        }
    }
    
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org")]
    public partial class LeRPSeGravaNotaTNotaNotaTItensItens {
        
        /// <summary>
        /// The item's position is read as an int, defaulting to 0 when missing. Neither uniqueness
        /// nor order among items is enforced.
        /// </summary>
        private int iSequenciaField;
        
        /// <summary>
        /// The service identifier is text, so its format is kept as read.
        /// </summary>
        private string iServicoField;
        
        private string sCNAEField;
        
        /// <summary>
        /// The service value, rate, ISS amount and total are each stored as read. This class
        /// derives none of them from the others, so an inconsistent set passes through unchanged.
        /// </summary>
        private decimal nValorServicoField;
        
        private string sDescricaoField;
        
        /// <summary>
        /// The rate is a decimal and carries no scale rule here. Both 5 and 0.05 are accepted
        /// alike.
        /// </summary>
        private decimal nAliquotaField;
        
        private decimal nValorIssField;
        
        private decimal nValorTotalField;
        
        /// <summary>
        /// Each item property maps one-to-one to its field and to the element of the same name.
        /// </summary>
        public int iSequencia {
            get {
                return this.iSequenciaField;
            }
            set {
                this.iSequenciaField = value;
            }
        }
        
        public string iServico {
            get {
                return this.iServicoField;
            }
            set {
                this.iServicoField = value;
            }
        }
        
        public string sCNAE {
            get {
                return this.sCNAEField;
            }
            set {
                this.sCNAEField = value;
            }
        }
        
        public decimal nValorServico {
            get {
                return this.nValorServicoField;
            }
            set {
                this.nValorServicoField = value;
            }
        }
        
        public string sDescricao {
            get {
                return this.sDescricaoField;
            }
            set {
                this.sDescricaoField = value;
            }
        }
        
        public decimal nAliquota {
            get {
                return this.nAliquotaField;
            }
            set {
                this.nAliquotaField = value;
            }
        }
        
        public decimal nValorIss {
            get {
                return this.nValorIssField;
            }
            set {
                this.nValorIssField = value;
            }
        }
        
        public decimal nValorTotal {
            get {
                return this.nValorTotalField;
            }
            set {
                this.nValorTotalField = value;
            }
        }
    }
}

#pragma warning restore 1591
