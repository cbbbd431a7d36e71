using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    /// <summary>
    /// One sale-billing instalment of a contract as ConsultarContratosDetalhesFaturamentoVenda lists it,
    /// with the number and issue date of its invoice (empty and DateTime.MinValue when it has none).
    /// </summary>
    public class MV_ContratosDetalhesFaturamentoVenda
    {
        public int Cod { get; set; }
        public DateTime? Data { get; set; }
        public decimal? Valor { get; set; }
        public string NumeroNota { get; set; }
        public DateTime DataNota { get; set; }
    }
}
