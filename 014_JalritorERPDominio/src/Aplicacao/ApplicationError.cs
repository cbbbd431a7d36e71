using System;
using System.Data.SqlClient;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.Aplicacao
{
    /// <summary>
    /// Records an error an API or application met in the ERP's error table (TAB_Erros), with the
    /// application's name, its stack trace, the time and the active user.
    /// </summary>
    public class ApplicationError
    {
        /// <summary>
        /// Called from the callers' catch blocks: the row is written straight on the context's
        /// connection, leaving any change the failed work left pending unsaved, and a failure to
        /// record is not raised, so the caller still answers with the error it met.
        /// </summary>
        public void EnviarErroPortal(DataBaseEntities db, string mensagem, string stackTrace, Aplicativo aplicativo = Aplicativo._ERP)
        {
            try
            {
                var contexto = db ?? new DataBaseEntities(true);
                int codUsuarios = contexto.CodUsuarioAuditoria();
                contexto.Database.ExecuteSqlCommand(
                    "INSERT INTO TAB_Erros (Descricao, StackTrace, Data, CodUsuarios) VALUES (@Descricao, @StackTrace, @Data, @CodUsuarios)",
                    new SqlParameter("@Descricao", string.Format("[{0}] {1}", aplicativo, mensagem)),
                    new SqlParameter("@StackTrace", (object)stackTrace ?? DBNull.Value),
                    new SqlParameter("@Data", DateTime.Now),
                    new SqlParameter("@CodUsuarios", codUsuarios > 0 ? (object)codUsuarios : DBNull.Value));
            }
            catch
            {
            }
        }
    }
}
