// Writes a note's integration flags.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota
{
    public class GravarNota
    {
        private DataBaseEntities _db;

        public GravarNota(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Sets whether Giver received each of the notes and saves; codes of unknown notes are
        /// skipped, and an empty list saves nothing.
        /// </summary>
        public void AtualizaNotasIntegracaoGiver(List<int> codNotas, bool integradaGiver)
        {
            if (codNotas == null || codNotas.Count == 0)
                return;

            foreach (var nota in _db.TAB_Notas.Where(x => codNotas.Contains(x.Cod)).ToList())
                nota.IntegradaGiver = integradaGiver;

            _db.SaveChanges();
        }
    }
}
