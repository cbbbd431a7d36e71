/*
 * View model for one approver's release status on a purchase order. It carries the keys, the
 * approver data and two read-only display strings, which are derived from the status and from the
 * approval date.
 */
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus.Entidades
{
    public class MV_AprovadoresStatus
    {
        public int Cod { get; set; }
        public int CodOrdemCompras { get; set; }
        public int CodGruposAprovacoesFaixasValoresAprovadores { get; set; }
        public int CodUsuariosAprovadores { get; set; }
        public string Aprovador { get; set; }
        public byte NivelUsuariosAprovadores { get; set; }
        public OrdemCompraLiberacaoStatus StatusLiberacao { get; set; }
        public string StatusLiberacaoDescricao => EnumHelper.RetornaDescricaoDoEnumerado(StatusLiberacao, true);
        public string Motivo { get; set; }
        public DateTime DataAprovacao { get; set; }
        /// <summary>
        /// An unset date (DateTime.MinValue) shows as an empty string; any other date is formatted
        /// by DateTime.ToString with the current culture.
        /// </summary>
        public string DataAprovacaoGrid => DataAprovacao == DateTime.MinValue ? string.Empty : DataAprovacao.ToString();
        public string Email { get; set; }
        public bool Ativo { get; set; }
    }
}
