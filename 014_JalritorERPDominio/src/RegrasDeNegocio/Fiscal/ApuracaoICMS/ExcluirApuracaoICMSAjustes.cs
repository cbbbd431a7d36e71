/*
 * Deletes ICMS calculation adjustments, one by key or several by list, first handing each
 * adjustment's document rows to ExcluirApuracaoICMSAjustesDocumentos on the same context. The
 * inner calls here pass false for persisteEntidade, so a single SaveChanges at the persisting call
 * writes the whole batch.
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
    public class ExcluirApuracaoICMSAjustes
    {
        private DataBaseEntities _db;
        public ExcluirApuracaoICMSAjustes(DataBaseEntities db = null)
        {
            if (db == null) { _db = new DataBaseEntities(); } else { _db = db; }

        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            TAB_ICMApuracaoAjustes apuracaoAjustes = _db.TAB_ICMApuracaoAjustes.Find(cod);

            if (apuracaoAjustes == null) throw new RegraDeNegocioException("Ajuste da Apuração ICMS não encontrada.");

            apuracaoAjustes.Validar(TipoDeValidacao.Exclusao, _db);

            List<int> documentosAjuste = _db.TAB_ICMApuracaoAjustesDocumentos.Where(ajd => ajd.CodICMApuracaoAjuste == cod).Select(ajd => ajd.Cod).ToList();

            // Documents are removed before their adjustment, in the same pending batch.
            if (documentosAjuste.Count() > 0) { new ExcluirApuracaoICMSAjustesDocumentos(_db).Excluir(documentosAjuste, false); }

            _db.TAB_ICMApuracaoAjustes.Remove(apuracaoAjustes);

            if (persisteEntidade) { _db.SaveChanges(); }
        }

        public void Excluir(List<int> ajustes, bool persisteEntidade)
        {
            // A missing or rejected key throws mid-loop; removals from earlier iterations remain
            // pending in the context, unsaved.
            foreach (int codAjuste in ajustes)
            {
                this.Excluir(codAjuste, false);
            }

            if (persisteEntidade) { _db.SaveChanges(); }
        }
    }
}
