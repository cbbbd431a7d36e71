using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IPM_1_0.Serializacao
{
    /// <summary>
    /// The provider's request document (root "nfse"): the invoice, its provider, customer, service
    /// items and products for sending; the note alone for cancelling; the query for a consultation.
    /// </summary>
    [XmlRoot("nfse", Namespace = "", IsNullable = false)]
    public class NFSe
    {
        [XmlAttribute]
        public string id { get; set; }

        public Pesquisa pesquisa { get; set; }

        public NF nf { get; set; }

        public Prestador prestador { get; set; }

        public Tomador tomador { get; set; }

        [XmlArray("itens")]
        [XmlArrayItem("lista")]
        public List<Itens> itens { get; set; }

        public Produtos produtos { get; set; }
    }

    public class Tomador
    {
        public string tipo { get; set; }
        public string cpfcnpj { get; set; }
        public string ie { get; set; }
        public string nome_razao_social { get; set; }
        public string sobrenome_nome_fantasia { get; set; }
        public string logradouro { get; set; }
        public string email { get; set; }
        public string numero_residencia { get; set; }
        public string complemento { get; set; }
        public string ponto_referencia { get; set; }
        public string bairro { get; set; }
        public string cidade { get; set; }
        public string cep { get; set; }
        public string ddd_fone_comercial { get; set; }
        public string fone_comercial { get; set; }
        public string ddd_fone_residencial { get; set; }
        public string fone_residencial { get; set; }
        public string ddd_fax { get; set; }
        public string fone_fax { get; set; }
    }

    /// <summary>
    /// One service item of the invoice (itens/lista).
    /// </summary>
    public class Itens
    {
        public string tributa_municipio_prestador { get; set; }
        public string codigo_local_prestacao_servico { get; set; }
        public string unidade_codigo { get; set; }
        public string unidade_quantidade { get; set; }
        public string unidade_valor_unitario { get; set; }
        public string codigo_item_lista_servico { get; set; }
        public string descritivo { get; set; }
        public string aliquota_item_lista_servico { get; set; }
        public string situacao_tributaria { get; set; }
        public string valor_tributavel { get; set; }
        public string valor_deducao { get; set; }
        public string valor_issrf { get; set; }
    }

    /// <summary>
    /// The products of the invoice; a service invoice sends the element empty.
    /// </summary>
    public class Produtos
    {
    }
}
