/*
 * Turns an adjustment entity into a new TAB_ICMApuracaoAjustes row, links its documents to it
 * through GravarApuracaoICMSAjustesDocumentos, runs the insertion check and adds it to the
 * context. It always inserts; there is no update path.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class GravarApuracaoICMSAjustes
    {
        private DataBaseEntities _db;

        public GravarApuracaoICMSAjustes(DataBaseEntities db = null)
        {
            if (db == null) { _db = new DataBaseEntities(); } else { _db = db; }
        }

        public TAB_ICMApuracaoAjustes Gravar(ApuracaoICMSAjustes apuracaoAjustes, bool PersisteEntidade)
        {
            try
            {
                TAB_ICMApuracaoAjustes tAB_ICMApuracaoAjustes = new TAB_ICMApuracaoAjustes();


                tAB_ICMApuracaoAjustes.CodICMApuracao = apuracaoAjustes.CodICMApuracao;
                tAB_ICMApuracaoAjustes.CodigoAjuste = apuracaoAjustes.CodigoAjuste;
                tAB_ICMApuracaoAjustes.DescricaoAjuste = apuracaoAjustes.DescricaoAjuste;
                tAB_ICMApuracaoAjustes.ValorAjuste = apuracaoAjustes.ValorAjuste;
                tAB_ICMApuracaoAjustes.TipoAjuste = apuracaoAjustes.TipoAjuste;
                tAB_ICMApuracaoAjustes.AjusteManual = apuracaoAjustes.AjusteManual;
                // Copying the navigation property lets a parent that has no key yet be linked, so
                // Entity Framework fills CodICMApuracao when both are saved.
                tAB_ICMApuracaoAjustes.TAB_ICMApuracao = apuracaoAjustes.TAB_ICMApuracao;



                if (apuracaoAjustes.ApuracaoICMSAjustesDocumentos != null)
                {
                    foreach (var tAB_ICMAjustesDocumentos in apuracaoAjustes.ApuracaoICMSAjustesDocumentos)
                    {
                        // Each document gets its back reference before being handed on, and the
                        // returned row is not kept here.
                        tAB_ICMAjustesDocumentos.TAB_ICMApuracaoAjustes = tAB_ICMApuracaoAjustes;
                        TAB_ICMApuracaoAjustesDocumentos tAB_ICMApuracaoAjustesDocumentos = new Fiscal.ApuracaoICMS.GravarApuracaoICMSAjustesDocumentos(_db).Gravar(tAB_ICMAjustesDocumentos, false);
                    }
                }

                // Validation runs before Add, so a rejection leaves this row out of the context.
                tAB_ICMApuracaoAjustes.Validar(TipoDeValidacao.Insercao, _db);

                _db.TAB_ICMApuracaoAjustes.Add(tAB_ICMApuracaoAjustes);

                // With false the insert stays pending until the caller saves the shared context.
                if (PersisteEntidade) { _db.SaveChanges(); }

                return tAB_ICMApuracaoAjustes;

            }
            catch (RegraDeNegocioException regraEx)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(regraEx.Message, regraEx);
            }

        }
    }
}
