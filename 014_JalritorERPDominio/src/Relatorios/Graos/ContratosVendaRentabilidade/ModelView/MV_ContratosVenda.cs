/*
 * A sales contract row in the profitability report. Valor is worked out on read as Quantidade
 * divided by PesoSaco times Preco, rounded to two places. PesoSaco reads as 1 unless Decimal() of
 * the stored value is positive. QuantidadeCompra, ValorCompra and PrecoCompra hold the totals of
 * the linked CPR purchases, written after loading. ReferenciarContratosCompraCPR is the flag the
 * report's predicate requires to be true.
 */
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade.ModelView
{
    public class MV_ContratosVenda
    {
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
        public string Clientes { get; set; }
        public int CodProdutos { get; set; }

        public int CodContratosGraos { get; set; }
        public string NumeroContrato { get; set; }

        public DateTime? DataVencimento { get; set; }
        public DateTime? DataEmissao { get; set; }

        public string Safra { get; set; }

        private decimal pesosaco;
        public decimal PesoSaco { get { return pesosaco.Decimal() > 0 ? pesosaco : 1; } set { pesosaco = value; } }

        public int Quantidade { get; set; }
        public decimal Preco { get; set; }

        public decimal Valor { get {
                decimal valor = 0;
                valor = (Quantidade / PesoSaco * Preco).Round(2);
                return valor; } }

        public int QuantidadeCompra { get; set; }
        public decimal PrecoCompra { get; set; }
        public decimal ValorCompra { get; set; }
        
        public bool ReferenciarContratosCompraCPR { get; set; }
    }
}
