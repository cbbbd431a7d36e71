/*
 * View-model row for a file-to-SQL link, holding both keys plus the linked definition's name,
 * which ConsultarArquivosSQLs fills from Nome.
 */
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs.Entidades
{
    public class MV_ArquivosSQLs
    {
        public int Cod { get; set; }

        public int CodGeradorRelatoriosArquivos { get; set; }

        public int CodGeradorRelatoriosSQLs { get; set; }

        public string DefinicoesSQLs { get; set; }
    }
}
