/*
 * Deletes one ICMS calculation by key after its Validar check for deletion, first removing its
 * adjustment rows through ExcluirApuracaoICMSAjustes on the same context. A missing key raises
 * RegraDeNegocioException before anything changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class ExcluirApuracaoICMS
    {
        private DataBaseEntities _db;
        public ExcluirApuracaoICMS(DataBaseEntities db = null)
        {
            if (db == null) { _db = new DataBaseEntities(); } else { _db = db; }
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            TAB_ICMApuracao icmApuracao = _db.TAB_ICMApuracao.Find(cod);

            if (icmApuracao == null) { throw new RegraDeNegocioException("Apuração ICMS não encontrada."); }

            icmApuracao.Validar(TipoDeValidacao.Exclusao, _db);

            // Only the keys are loaded; each adjustment is then found and removed one by one, and
            // saving is left to this method.
            List<int> ajustes = _db.TAB_ICMApuracaoAjustes.Where(aj => aj.CodICMApuracao == cod).Select(aj => aj.Cod).ToList();

            if (ajustes.Count() > 0)
            {
                new ExcluirApuracaoICMSAjustes(_db).Excluir(ajustes, false);
            }

            _db.TAB_ICMApuracao.Remove(icmApuracao);

            // With false the deletes stay pending in the shared context until the caller saves.
            if (persisteEntidade) { _db.SaveChanges(); }
        }
    }
}
