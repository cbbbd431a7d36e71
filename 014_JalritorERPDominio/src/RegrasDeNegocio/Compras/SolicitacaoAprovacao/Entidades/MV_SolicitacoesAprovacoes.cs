/*
 * Flat record of an approval request for a quotation, with its request and decision dates (either
 * may be null), reason, approval status as an enum and quotation status as a raw byte.
 */
#region Usings

using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.SolicitacaoAprovacao.Entidades
{
    public class MV_SolicitacoesAprovacoes
    {
        #region Propriedades

        public int CodCotacoes { get; set; }
        public DateTime? DataSolicitacao { get; set; }
        public OrdemCompraLiberacaoStatus StatusAprovacao { get; set; }
        public Byte StatusCotacao { get; set; }
        public string Motivo { get; set; }
        public DateTime? DataAprovacao { get; set; }

        #endregion
    }
}
