/*
 * Holds one row of the seed-production report as plain properties: product and producer each by
 * code and name, Safra, UnidadeVenda, BoletimAnalise, Status, Situacao, a creation date and two
 * separate decimal quantities.
 */
using System;
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView
{
    public class MV_ProducoesSementes
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodProdutor { get; set; }
        public string Produtor { get; set; }
        public decimal Quantidade { get; set; }
        public string Safra { get; set; }
        public string UnidadeVenda { get; set; }
        public string BoletimAnalise { get; set; }
        public string Status { get; set; }
        public string Situacao { get; set; }
        public DateTime DataCriacao { get; set; }
        public decimal QuantidadeItens { get; set; }
    }
}
