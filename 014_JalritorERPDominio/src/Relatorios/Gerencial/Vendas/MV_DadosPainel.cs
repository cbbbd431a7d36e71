using System;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// One line of a sales panel: what it groups (Cod, its parent CodPai, Tipo "G" group or "P"
    /// product, the grid level), the value of each period column (P0 to P23, in the order of
    /// Vendas.MontaPeriodos), the total, the share of the revenue, the margin and the markup.
    /// </summary>
    public class MV_DadosPainel
    {
        public string Cod { get; set; }
        public string CodPai { get; set; }
        public string CodClientes { get; set; }
        public string CodProdutos { get; set; }
        public string Tipo { get; set; }
        public string Nivel { get; set; }
        public string Descricao { get; set; }
        public string DescricaoToolTip { get; set; }
        public string Telefone { get; set; }
        public bool GrupoEconomico { get; set; }
        public DateTime DataUltimaVenda { get; set; }

        /// <summary>dd/MM/yyyy, or empty when there is no sale date.</summary>
        public string DataUltimaVendaFormatada
        {
            get { return DataUltimaVenda == DateTime.MinValue ? string.Empty : DataUltimaVenda.ToString("dd/MM/yyyy"); }
        }

        public decimal P0 { get; set; }
        public decimal P1 { get; set; }
        public decimal P2 { get; set; }
        public decimal P3 { get; set; }
        public decimal P4 { get; set; }
        public decimal P5 { get; set; }
        public decimal P6 { get; set; }
        public decimal P7 { get; set; }
        public decimal P8 { get; set; }
        public decimal P9 { get; set; }
        public decimal P10 { get; set; }
        public decimal P11 { get; set; }
        public decimal P12 { get; set; }
        public decimal P13 { get; set; }
        public decimal P14 { get; set; }
        public decimal P15 { get; set; }
        public decimal P16 { get; set; }
        public decimal P17 { get; set; }
        public decimal P18 { get; set; }
        public decimal P19 { get; set; }
        public decimal P20 { get; set; }
        public decimal P21 { get; set; }
        public decimal P22 { get; set; }
        public decimal P23 { get; set; }

        public decimal Total { get; set; }
        public decimal Perc { get; set; }
        public decimal Margem { get; set; }
        public decimal MRK { get; set; }
    }
}
