// Runs a batch of SQL statements as one unit, the way the PDV sync's VariasEtapasSQL does (016
// MOD_DB).
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio
{
    public partial class DataBaseEntities
    {
        /// <summary>
        /// Runs every non-blank statement in order inside one transaction. Returns an empty text when
        /// all ran and were committed; on the first failure everything is rolled back and the text
        /// "Erro: " followed by the error is returned instead of thrown.
        /// </summary>
        public string VariasEtapasSQLNew(List<string> consultas)
        {
            using (var transacao = Database.BeginTransaction())
            {
                try
                {
                    foreach (string consulta in consultas)
                    {
                        if (!string.IsNullOrWhiteSpace(consulta))
                            Database.ExecuteSqlCommand(consulta);
                    }

                    transacao.Commit();
                    return string.Empty;
                }
                catch (Exception ex)
                {
                    transacao.Rollback();
                    return "Erro: " + ex.Message;
                }
            }
        }
    }
}
