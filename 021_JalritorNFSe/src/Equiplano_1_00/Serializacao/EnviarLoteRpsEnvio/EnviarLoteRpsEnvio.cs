// Equiplano (esnfs 1.00) layout, xsd.exe style: EnviarLoteRpsEnvio, with the members this provider's code fills. Its elements are unqualified.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.EnviarLoteRpsEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.equiplano.com.br/esnfs")]
    [XmlRoot(Namespace = "http://www.equiplano.com.br/esnfs", IsNullable = false)]
    public partial class EnviarLoteRpsEnvio
    {
        /// <summary>
        /// lote is the single child of the root, written without a namespace like every element
        /// below it.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public EnviarLoteRpsEnvioLote lote { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcRps
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrRps { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrEmissorRps { get; set; }
        /// <summary>
        /// With no DataType set, dtEmissaoRps is written as a full date and time, not as a date
        /// only.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime dtEmissaoRps { get; set; }
        /// <summary>
        /// stRps, tpTributacao and isIssRetido are ints without flags, so each is always written, 0
        /// if unset.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int stRps { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int tpTributacao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int isIssRetido { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcTomador tomador { get; set; }
        /// <summary>
        /// XmlArray writes a listaServicos wrapper element, with one servico child for each array
        /// entry, in array order.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("servico", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tcServico[] listaServicos { get; set; }
        /// <summary>
        /// vlTotalRps and vlLiquidoRps are always written. A decimal keeps its scale and uses a
        /// dot, so 150.00m is written as "150.00".
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal vlTotalRps { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal vlLiquidoRps { get; set; }
        /// <summary>
        /// When retencoes is null, no retencoes element is written.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcRetencoes retencoes { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcServico
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrServicoItem { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrServicoSubItem { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal vlServico { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal vlAliquota { get; set; }
        /// <summary>
        /// deducao is written only when set, and it sits between the rate and the base in the
        /// servico element.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcDeducao deducao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal vlBaseCalculo { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal vlIssServico { get; set; }
        /// <summary>
        /// The discrimination text is left out when null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string dsDiscriminacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcTomador
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcDocumento documento { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nmTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string dsEmail { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrInscricaoEstadual { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string dsEndereco { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrEndereco { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string dsComplemento { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nmBairro { get; set; }
        /// <summary>
        /// Each entry of Items is written under the element name at the same index of
        /// ItemsElementName, so the tomador's location is given as an IBGE code, a foreign city
        /// name or a state name. The entries are written in array order.
        /// </summary>
        [XmlElement("nmCidadeEstrangeira", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("nmUf", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("nrCidadeIbge", typeof(string), Form = XmlSchemaForm.Unqualified, DataType = "integer")]
        [XmlChoiceIdentifier("ItemsElementName")]
        public string[] Items { get; set; }
        /// <summary>
        /// This array must line up with Items index by index: one choice for each value.
        /// </summary>
        [XmlIgnore]
        public ItemsChoiceType[] ItemsElementName { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nmPais { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrCep { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrTelefone { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcDocumento
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrDocumento { get; set; }
        /// <summary>
        /// tpDocumento has no flag, so it is always written, and an unset document type writes "1".
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public TpDocumento tpDocumento { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string dsDocumentoEstrangeiro { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public enum TpDocumento
    {
        /// <summary>
        /// XmlEnum maps the members to the codes "1", "2" and "3", so Item2 is written as "2".
        /// </summary>
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    /// <summary>
    /// The member names must match the three XmlElement names on tcTomador.Items. The order of the
    /// members does not set the order of the XML, which follows the Items array.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos", IncludeInSchema = false)]
    public enum ItemsChoiceType
    {
        nrCidadeIbge,
        nmCidadeEstrangeira,
        nmUf
    }
}
