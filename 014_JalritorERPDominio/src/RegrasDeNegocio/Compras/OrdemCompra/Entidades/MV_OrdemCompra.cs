#region Usings

using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Entidades
{
    /// <summary>
    /// Input for Gravar. Cod and Status are ignored there: the requisition's own status is read
    /// from the database and must be AguardandoCotacao.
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
