using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Core.Objects.DataClasses;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosSQLs
    {
        // Qualquer regra de validação deve ser codificada em TAB_GeradorRelatoriosSQLs.cs e não aqui.

        // Propriedades principais
        public int Cod { get; set; }

        // Propriedades 
        public int CodGeradorRelatoriosVersoes { get; set; }
        /// <summary>
        /// Stored without accents and may not contain inner spaces; see ValidarCampos.
        /// </summary>
        public string Nome { get; set; }
        public string SQLConsulta { get; set; }

        // Propriedades relacionadas (chave estrangeira)
        public virtual TAB_GeradorRelatoriosVersoes TAB_GeradorRelatoriosVersoes { get; set; }
        public virtual ICollection<TAB_GeradorRelatoriosArquivosSQLs> TAB_GeradorRelatoriosArquivosSQLs { get; set; }
    }
}
