// Infisc 1.1 layout (no namespace), xsd.exe style: the parts of the NFS-e batch and the cancellation request
// that this provider's code fills, with those members only.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class prest
    {
        /// <summary>
        /// The serializer writes each property as a child element named after the property, in
        /// declaration order and with no namespace. A null string property is left out rather than
        /// written empty.
        /// </summary>
        public string CNPJ { get; set; }
        public string xNome { get; set; }
        public string IM { get; set; }
        /// <summary>
        /// The nested object becomes an &lt;end&gt; element holding the address fields below; left
        /// null, the whole element is omitted.
        /// </summary>
        public end end { get; set; }
        public string regimeTrib { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class end
    {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public string cPais { get; set; }
        public string xPais { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class TomS
    {
        /// <summary>
        /// The choice identifier picks the element name for Item: ItemElementName CPF writes
        /// &lt;CPF&gt; and CNPJ writes &lt;CNPJ&gt;. CNPJ is the enum's first member and so its
        /// default, so a choice left unset writes the value under &lt;CNPJ&gt;.
        /// </summary>
        [XmlElement("CNPJ", typeof(string))]
        [XmlElement("CPF", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// This flag is kept out of the XML itself; it only decides the name used for Item.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
        public string IM { get; set; }
        public string xNome { get; set; }
        public ender ender { get; set; }
        public string fone { get; set; }
    }

    /// <summary>
    /// The member names must match the XmlElement names on TomS.Item exactly, because the
    /// serializer maps the choice by name.
    /// </summary>
    [Serializable]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class ender
    {
        /// <summary>
        /// The taker's address is a separate class from end, without nro and xCpl, so it serializes
        /// only these eight elements.
        /// </summary>
        public string xLgr { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public string cPais { get; set; }
        public string xPais { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class dadosDaObra
    {
        public string xLogObra { get; set; }
        public string cCidadeObra { get; set; }
        public string xCidadeObra { get; set; }
        public string xUfObra { get; set; }
        public string cPaisObra { get; set; }
        public string xPaisObra { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class transportadora
    {
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class det
    {
        public string nItem { get; set; }
        public serv serv { get; set; }
        public ISSST ISSST { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class serv
    {
        public string cServ { get; set; }
        public string cLCServ { get; set; }
        public string xServ { get; set; }
        public string localTributacao { get; set; }
        public string localVerifResServ { get; set; }
        public string uTrib { get; set; }
        /// <summary>
        /// Decimals have no Specified flag, so they are always written and an unset amount appears
        /// as 0. The value keeps its scale in invariant format, e.g. 2.50m is written as 2.50.
        /// </summary>
        public decimal qTrib { get; set; }
        public decimal vUnit { get; set; }
        public decimal vServ { get; set; }
        public decimal vDesc { get; set; }
        public decimal vBCISS { get; set; }
        public decimal pISS { get; set; }
        public decimal vISS { get; set; }
        public decimal vRetINSS { get; set; }
        public decimal vRetIR { get; set; }
        public decimal vRetCOFINS { get; set; }
        public decimal vRetCSLL { get; set; }
        public decimal vRetPISPASEP { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class ISSST
    {
        public decimal vRedBCST { get; set; }
        public decimal vBCST { get; set; }
        public decimal pISSST { get; set; }
        public decimal vISSST { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class total
    {
        /// <summary>
        /// The totals are written as given; nothing here sums them from the det items, so the
        /// caller keeps them consistent.
        /// </summary>
        public decimal vServ { get; set; }
        public decimal vDesc { get; set; }
        public decimal vtNF { get; set; }
        public decimal vtLiq { get; set; }
        public Ret Ret { get; set; }
        public ISS ISS { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class Ret
    {
        public decimal vRetIR { get; set; }
        public decimal vRetPISPASEP { get; set; }
        public decimal vRetCOFINS { get; set; }
        public decimal vRetCSLL { get; set; }
        public decimal vRetINSS { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class ISS
    {
        public decimal vBCISS { get; set; }
        public decimal vISS { get; set; }
        public decimal vBCSTISS { get; set; }
        public decimal vSTISS { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class fat
    {
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public partial class inutilizado
    {
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    [XmlRoot(Namespace = "", IsNullable = false)]
    public partial class pedCancelaNFSe
    {
        /// <summary>
        /// This serializes as the root &lt;pedCancelaNFSe&gt; with no namespace, its three children
        /// in this order.
        /// </summary>
        public string CNPJ { get; set; }
        public string chvAcessoNFSe { get; set; }
        public string motivo { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    [XmlRoot(Namespace = "", IsNullable = false)]
    public partial class pedidoStatusLote
    {
        /// <summary>
        /// ConsultasNFSe.Consultar_SituacaoLote fills CNPJ from Emi_CPF_CNPJ and cLote from
        /// NumeroProtocolo. The root has no namespace, and that caller strips the xsd and xsi
        /// declarations the serializer adds.
        /// </summary>
        public string CNPJ { get; set; }
        public string cLote { get; set; }
    }
}
