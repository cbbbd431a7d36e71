/*
 * Flat record for one client title, with company and client, title identifiers, a boleto number,
 * due date and net value.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class ContasPagarReceber
    {
        public string Empresa { get; set; }
        public int CodCliente { get; set; }
        public string Cliente { get; set; }
        public int CodFinanceiroTitulo { get; set; }
        public string NumeroTitulo { get; set; }
        public int Boleto { get; set; }
        public DateTime DataVencimento { get; set; }
        public decimal ValorLiquido { get; set; }
    }
}
