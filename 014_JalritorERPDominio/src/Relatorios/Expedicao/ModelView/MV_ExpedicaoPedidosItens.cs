/*
 * One printed item row of the expedition and order-item reports, holding product, package, client
 * and expedition/order keys. The report builder scans EmbalagemRetornavel, LocalEstoque,
 * QuantidadeEmbalagem, LoteSeparacao and CodEmpresas to set columns, header text and logo.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Expedicao.ModelView
{
    public class MV_ExpedicaoPedidosItens
    {

        public int Cod { get; set; }

        public string Referencia { get; set; }

        public string Marca { get; set; }

        public string Descricao { get; set; }

        public string UN { get; set; }

        public decimal PesoBruto { get; set; }

        public string QuantidadeEmbalagem { get; set; }

        public string Tratamento { get; set; }

        public string Embalagem { get; set; }

        public string Peneira { get; set; }

        public decimal Quantidade { get; set; }

        public decimal Saldo { get; set; }

        public decimal Multiplicador { get; set; }

        public string UNC { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }

        public string Transportador { get; set; }

        public string LocalEstoque { get; set; }

        public bool EmbalagemRetornavel { get; set; }

        /// <summary>
        /// Zero for non-returnable packages; otherwise Quantidade times Multiplicador, with a zero
        /// multiplier treated as 1. Quantidade 10 gives 10 with multiplier 0 and 120 with
        /// multiplier 12.
        /// </summary>
        public decimal QuantidadeRetornavel
        {
            get
            {
                if (!this.EmbalagemRetornavel)
                    return 0.00m;
                else if (this.Multiplicador == decimal.Zero)
                    return this.Quantidade;
                else
                    return this.Quantidade * this.Multiplicador;
            }
        }

        public decimal Cubagem { get; set; }

        public string Fornecedor { get; set; }

        public string DescricaoGrupo { get; set; }

        public int CodEmpresas { get; set; }

        public int CodExpedicao { get; set; }

        public int CodExpedicaoItens { get; set; }

        public int CodPedidos { get; set; }

        public int CodPedidosItens { get; set; }

        public string Situacao { get; set; }

        public string LoteSeparacao { get; set; }

    }
}
