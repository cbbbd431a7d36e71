// ISS.net 1.0 (ABRASF 1.0) layout, xsd.exe style: servico_consultar_situacao_lote_rps_envio.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_consultar_situacao_lote_rps_envio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_consultar_situacao_lote_rps_envio.xsd")]
    [XmlRoot(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_consultar_situacao_lote_rps_envio.xsd", IsNullable = false)]
    public partial class ConsultarSituacaoLoteRpsEnvio
    {
        /// <summary>
        /// Root of the situation query, with Prestador and Protocolo as its two members. Both are
        /// written in the root's namespace, while the elements inside Prestador take the
        /// tipos_complexos namespace declared on tcIdentificacaoPrestador.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        /// <summary>
        /// A null Protocolo is left out of the XML rather than written as an empty element.
        /// </summary>
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// The serializer picks this element's name from ItemElementName, so the same string goes
        /// out either as Cnpj or as Cpf.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Never written itself. It defaults to Cnpj, the first member, so a CPF number stays under
        /// the Cnpj element unless the caller sets CPF.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        /// <summary>
        /// Member names must match the element names listed on Item, which is why CPF needs its
        /// XmlEnum.
        /// </summary>
        Cnpj,
        // The code names it CPF; the element it stands for is Cpf.
        [XmlEnum("Cpf")]
        CPF
    }
}
