using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Core.Objects.DataClasses;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosArquivosSQLs
    {
        // Qualquer regra de validação deve ser codificada em TAB_GeradorRelatoriosArquivosSQLs.cs e não aqui.

        // Propriedades principais
        public int Cod { get; set; }

        // Propriedades 
        public int CodGeradorRelatoriosArquivos { get; set; }
        /// <summary>
        /// Together with CodGeradorRelatoriosArquivos this forms a link whose pair may appear only
        /// once.
        /// </summary>
        public int CodGeradorRelatoriosSQLs { get; set; }

        // Propriedades relacionadas (chave estrangeira)
        public virtual TAB_GeradorRelatoriosArquivos TAB_GeradorRelatoriosArquivos { get; set; }
        public virtual TAB_GeradorRelatoriosSQLs TAB_GeradorRelatoriosSQLs { get; set; }
    }
}
