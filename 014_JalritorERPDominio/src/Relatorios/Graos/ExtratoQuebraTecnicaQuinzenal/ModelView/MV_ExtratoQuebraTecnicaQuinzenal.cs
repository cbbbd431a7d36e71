using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.ModelView
{
    /// <summary>
    /// One line of the statement: a weighing or a note moving the stored grain (Quantidade in kg,
    /// negative when it leaves), or a fortnight's storage fee or shrinkage entry. The values are
    /// worked out from the line: the receiving fee of a weighing's sacks, the storage fee of the
    /// sacks stored before a fortnight's fee entry; Valor is what the line charges.
    /// </summary>
    public class MV_ExtratoQuebraTecnicaQuinzenal
    {
        public TipoMovimento TipoMovimento { get; set; }
        public string NumeroRomaneio { get; set; }
        public string NumeroNota { get; set; }
        public string NFP { get; set; }
        public decimal PesoSaco { get; set; }
        public DateTime Data { get; set; }
        public string Historico { get; set; }
        /// <summary>Empty for grain that comes in (weighings, purchase notes); the operation's description otherwise.</summary>
        public string TipoNatureza { get; set; }
        public decimal Quantidade { get; set; }
        public int QuantidadeBruta { get; set; }
        public decimal QuantidadeQuebra { get; set; }
        public decimal Umidade { get; set; }
        public decimal ValorTaxaRecebimentoSC { get; set; }
        public decimal ValorTaxaArmazenagemDiariaSC { get; set; }
        public decimal PercentualTaxaQuebraTecnicaDiariaPeso { get; set; }
        public decimal SaldoAnteriorQuantidade { get; set; }
        public decimal SaldoQuantidade { get; set; }
        public decimal SaldoAnteriorValor { get; set; }
        public int TotalizadorQuantidadeBruta { get; set; }
        public decimal TotalizadorQuantidadeSC { get; set; }
        public decimal TotalizadorQuantidadeKG { get; set; }

        /// <summary>The line's quantity in sacks (0 without a sack weight).</summary>
        public decimal QuantidadeSC
        {
            get { return PesoSaco == 0 ? 0 : Quantidade / PesoSaco; }
        }

        /// <summary>A weighing's receiving fee: its sacks times the fee per sack of its moisture band.</summary>
        public decimal ValorTaxaRecebimento
        {
            get { return TipoMovimento == TipoMovimento.Romaneio ? QuantidadeSC * ValorTaxaRecebimentoSC : 0; }
        }

        /// <summary>A fortnight's storage fee: the sacks stored before it times the fee per sack.</summary>
        public decimal ValorTaxaArmazenagem
        {
            get
            {
                if (TipoMovimento != TipoMovimento.TaxaArmazenagemQuinzenal || PesoSaco == 0 || SaldoAnteriorQuantidade <= 0) return 0;
                return SaldoAnteriorQuantidade / PesoSaco * ValorTaxaArmazenagemDiariaSC;
            }
        }

        /// <summary>What the line charges (receiving plus storage fee).</summary>
        public decimal Valor
        {
            get { return ValorTaxaRecebimento + ValorTaxaArmazenagem; }
        }

        /// <summary>The value owed after the line.</summary>
        public decimal SaldoValor
        {
            get { return SaldoAnteriorValor + Valor; }
        }
    }
}
