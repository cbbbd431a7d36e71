#region Usings

using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Entidades
{
    /// <summary>
    /// Input for Gravar. Cod is ignored there, and Status must hold the requisition's status,
    /// AguardandoCotacao.
    /// </summary>
    public class MV_OrdemCompra
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime Data { get; set; }
        public DateTime? DataSolicitacaoAprovacao { get; set; }
        public byte Status { get; set; }
        public int? CodFuncionarios { get; set; }
        public int CodRequisicoesCompras { get; set; }
        public int CodCentrosCusto { get; set; }
        public int CodSubCentrosCusto { get; set; }
    }
}
