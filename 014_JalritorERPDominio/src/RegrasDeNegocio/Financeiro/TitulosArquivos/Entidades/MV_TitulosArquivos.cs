/*
 * Input to GravarTitulosArquivos.Gravar. CodFinanceiroTitulos must name an existing title, and
 * each entry in Arquivos becomes one saved row and file.
 */
using System.Collections.Generic;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos.Entidades
{
    /// <summary>
    /// ModelView da classe <see cref="Repositorio.ModelERP.TAB_FinanceiroTitulosArquivos" />.
    /// </summary>
    public class MV_TitulosArquivos
    {
        public int CodFinanceiroTitulos { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
    }
}
