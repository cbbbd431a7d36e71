using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.ModelView
{
    /// <summary>Receiving summary: the weighings of one fee per sack.</summary>
    public class MV_ResumoRecepcao
    {
        public decimal QuantidadeValor { get; set; }
        public decimal QuantidadeSC { get; set; }
        public decimal Valor { get; set; }
        public decimal TaxaValor { get; set; }
    }

    /// <summary>Storage summary: one fortnight's stored sacks and fee.</summary>
    public class MV_ResumoArmazenagem
    {
        public decimal QuantidadeSC { get; set; }
        public decimal Valor { get; set; }
        public DateTime Quinzena { get; set; }
        public decimal TaxaValor { get; set; }
    }

    /// <summary>Shrinkage summary: one fortnight's balance, the weight taken and its percentage.</summary>
    public class MV_ResumoQuebraTecnica
    {
        public decimal QuantidadeValor { get; set; }
        public decimal Peso { get; set; }
        public DateTime Quinzena { get; set; }
        public decimal TaxaPorcentagem { get; set; }
    }
}
