/*
 * Records one change to a DAV item, with the change date and type. Unlike the item record,
 * discount and surcharge are stored values, not derived. Rate, cancel flag and decimal places
 * follow the same rules as the item record, and logs, products and keys stay out of JSON.
 */
using System;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    public class RegistroD4
    {
        /// <summary>
        /// Ten-digit zero padding: 45 becomes "0000000045", and null becomes ten zeros.
        /// </summary>
        public string NumeroDAV { get { return _NumeroDAV.ToString().PadLeft(10, '0'); } }

        public DateTime DataAlteracao { get; set; }

        public int CodProduto { get; set; }

        public string Descricao { get; set; }

        public decimal Quantidade { get; set; }

        public string Unidade { get; set; }

        public decimal ValorUnitario { get; set; }

        public decimal ValorDesconto { get; set; }

        public decimal ValorAcrescimo { get; set; }

        public decimal ValorTotal { get; set; }

        public string Tributacao { get; set; }

        public decimal Aliquota
        {
            get
            {
                // The ICMS rate is exposed only for the exact code "T"; every other code publishes
                // 0.
                return Tributacao == "T" ? AliquotaICMS : 0;
            }
        }

        /// <summary>
        /// Fixed output: never cancelled, always two decimal places for quantity and unit value.
        /// </summary>
        public bool Cancelado { get { return false; } }

        public int CasasDecimaisQuantidade { get { return 2; } }

        public int CasasDecimaisValoUnitario { get { return 2; } }

        public string TipoAlteracao { get; set; }

        public int QuantidadeRegistrosEvidencia { get; set; }

        [JsonIgnore]
        public int? _NumeroDAV { get; set; }

        /// <summary>
        /// A second, JSON-ignored timestamp held beside the serialized DataAlteracao.
        /// </summary>
        [JsonIgnore]
        public DateTime DataHora { get; set; }

        [JsonIgnore]
        public decimal AliquotaICMS { get; set; }

        [JsonIgnore]
        public string CSOSN { get; set; }

        [JsonIgnore]
        public string CST { get; set; }

        [JsonIgnore]
        public int? ChaveTAB_DavLogs { get; set; }

        [JsonIgnore]
        public int? ChaveTAB_Produtos { get; set; }

        [JsonIgnore]
        public int? ChaveTAB_ProdutosICMS { get; set; }

        [JsonIgnore]
        public int? ChaveDAV { get; set; }
    }
}
