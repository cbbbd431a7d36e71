/*
 * Carries cheque attachments. Gravar reads Arquivos and CodUsuarios to create rows, and
 * GravaCheque reads CodCheques to link the user's pending rows.
 */
using System.Collections.Generic;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos.Entidades
{
    /// <summary>
    /// ModelView da classe <see cref="Repositorio.ModelERP.TAB_ChequesArquivos" />.
    /// </summary>
    public class MV_ChequesArquivos
    {
        public List<int> Cod { get; set; }
        public int? CodCheques { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
        public int? CodUsuarios { get; set; }
    }
}
