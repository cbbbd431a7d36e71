using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    /// <summary>
    /// A sale-billing instalment of a contract as GravarContratosDetalhesFaturamentoVenda takes it: Cod
    /// above zero updates that instalment; TAB_Contratos, when given, spares looking the contract up.
    /// </summary>
    public class ContratosDetalhesFaturamentoVenda
    {
        public int Cod { get; set; }
        public int CodContratos { get; set; }
        public decimal? Valor { get; set; }
        public DateTime? Data { get; set; }
        public TAB_Contratos TAB_Contratos { get; set; }
    }
}
