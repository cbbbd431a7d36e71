/*
 * Defines XML-serializable shapes for the IPM request: Pesquisa is the root of a status query, and
 * NF, Prestador and Rps hold note, provider and receipt data. Monetary fields are strings, so
 * callers format the numbers themselves, with a comma decimal separator as TransmitirNFSe does.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IPM_1_0.Serializacao
{
    public class NF
    {
        /// <summary>
        /// Every member is a string, so XmlSerializer writes whatever text the caller put in, with
        /// no number formatting of its own.
        /// </summary>
        public string numero { get; set; }
        public string serie_nfse { get; set; }
        public string situacao { get; set; }
        public string valor_total { get; set; }
        public string valor_desconto { get; set; }
        public string valor_ir { get; set; }
        public string valor_inss { get; set; }
        public string valor_contribuicao_social { get; set; }
        public string valor_rps { get; set; }
        public string valor_pis { get; set; }
        public string valor_cofins { get; set; }
        public string observacao { get; set; }
    }

    [Serializable()]
    [XmlType(AnonymousType = true)]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlRoot("pesquisa", Namespace = "", IsNullable = false)]
    public class Pesquisa
    {

        public string codigo_autenticidade { get; set; }

        public string numero { get; set; }

        public string serie { get; set; }

        public string cadastro { get; set; }
    }

    public class Prestador
    {
        public string cpfcnpj { get; set; }
        public string cidade { get; set; }
    }

    public class Rps
    {
        /// <summary>
        /// Unlike the other classes here, these two fields are ints. They are serialized even when
        /// left at 0.
        /// </summary>
        public int nro_recibo_provisorio { get; set; }
        public int serie_recibo_provisorio { get; set; }
        public string data_emissao_recibo_provisorio { get; set; }
        public string hora_emissao_recibo_provisorio { get; set; }
    }   
}
