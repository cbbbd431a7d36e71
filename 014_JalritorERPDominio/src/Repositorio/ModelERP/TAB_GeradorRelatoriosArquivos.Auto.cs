/*
 * Entity shape for a report-generator file: its bytes, description and owning version, plus the
 * message-sending configurations, SQL-definition links and automatic routines that refer to it.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Core.Objects.DataClasses;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosArquivos
    {
        // Qualquer regra de validação deve ser codificada em TAB_GeradorRelatoriosArquivos.cs e não aqui.

        public TAB_GeradorRelatoriosArquivos()
        {
            // Only this collection is created here; on a newly constructed instance the SQL-link
            // and routine collections start null, so code that walks them must check for null.
            this.TAB_ConfiguradorEnvioMensagem = new HashSet<TAB_ConfiguradorEnvioMensagem>();
        }

        // Propriedades principais
        public int Cod { get; set; }

        // Propriedades 
        public byte[] ArquivoBytes { get; set; }
        public int CodGeradorRelatoriosVersoes { get; set; }
        public string Descricao { get; set; }

        // Propriedades relacionadas (chave estrangeira)
        public virtual TAB_GeradorRelatoriosVersoes TAB_GeradorRelatoriosVersoes { get; set; }
        public virtual ICollection<TAB_ConfiguradorEnvioMensagem> TAB_ConfiguradorEnvioMensagem { get; set; }
        public virtual ICollection<TAB_GeradorRelatoriosArquivosSQLs> TAB_GeradorRelatoriosArquivosSQLs { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasEnvioRelatorios> TAB_RotinasAutomaticasEnvioRelatorios { get; set; }
    }
}
