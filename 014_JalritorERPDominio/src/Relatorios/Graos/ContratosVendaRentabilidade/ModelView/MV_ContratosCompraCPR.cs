/*
 * A CPR purchase row linked to a sale through CodContratosGraos. Valor is worked out on read as
 * sacks times price: Quantidade 3000 with PesoSaco 60 gives 50 sacks, and at Preco 50 that is
 * 2500.00.
 */
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade.ModelView
{
    public class MV_ContratosCompraCPR
    {
        public int CodContratosGraos { get; set; }
        public int CodClientes { get; set; }
        public string Clientes { get; set; }
        public int NumeroCPR { get; set; }

        public DateTime? DataVencimento { get; set; }

        public int Quantidade { get; set; }
        public decimal Preco { get; set; }

        private decimal pesosaco;
        public decimal PesoSaco { get { return pesosaco.Decimal() > 0 ? pesosaco : 1; } set { pesosaco = value; } }

        public decimal Valor { get { 
                decimal valor = 0;
                valor = (Quantidade / PesoSaco * Preco).Round(2);
                return valor; } }
    }
}
