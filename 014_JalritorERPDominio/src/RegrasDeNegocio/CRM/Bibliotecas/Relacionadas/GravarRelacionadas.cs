/*
 * Creates relations between library entries and keeps their Ordem values in sequence per owner.
 * Gravar adds a relation at the order value the repository returns for that owner and saves at
 * once. ReordenarColunas moves one relation to another's position, or closes the gap left by a
 * deleted one, by shifting the rows in between by one.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas {
    public class GravarRelacionadas {
        private DataBaseEntities _db;

        public GravarRelacionadas(DataBaseEntities db) {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(Entidades.Relacionada relacionada) {

            crm_TAB_BibliotecaConteudoRelacionadas bibliotecaRelacionada = new crm_TAB_BibliotecaConteudoRelacionadas();
            // Cod stores the owner and CodBibliotecaConteudo the related entry, the layout
            // ConsultarRelacionadas and ExcluirRelacionadas query by.
            bibliotecaRelacionada.Cod = relacionada.CodBibliotecaConteudo;
            bibliotecaRelacionada.CodBibliotecaConteudo = relacionada.CodBibliotecaConteudoRelacionadas;
            // Ordem comes from GetNext over Ordem, limited to rows of the same owner, so numbering
            // is per owning entry.
            bibliotecaRelacionada.Ordem = new RepositorioEF<crm_TAB_BibliotecaConteudoRelacionadas>
            {
                    Context = _db
            }.GetNext(x => x.Ordem, y => y.Cod == relacionada.CodBibliotecaConteudo, false);
            bibliotecaRelacionada.Validar(TipoDeValidacao.Gravar, _db);
            _db.crm_TAB_BibliotecaConteudoRelacionadas.Add(bibliotecaRelacionada);

            _db.SaveChanges();
        }

        public void ReordenarColunas(int CodBibliotecaConteudoRelacionadaOrigem, int CodBibliotecaConteudoRelacionadaDestino, int CodBibliotecaConteudo, bool persisteEntidade, bool excluindoBibliotecaConteudoRelacionadaOrigem) {
            crm_TAB_BibliotecaConteudoRelacionadas relacionadaOrigem = _db.crm_TAB_BibliotecaConteudoRelacionadas.Where(x => x.Cod == CodBibliotecaConteudo && x.CodBibliotecaConteudo == CodBibliotecaConteudoRelacionadaOrigem).FirstOrDefault();
            int ordemColunaOrigem = relacionadaOrigem.Ordem;

            // When the origin is being deleted there is no destination, so this stays 0 and only
            // rows after the origin shift.
            int ordemColunaDestino = 0;
            if(!excluindoBibliotecaConteudoRelacionadaOrigem)
                ordemColunaDestino = _db.crm_TAB_BibliotecaConteudoRelacionadas.Where(x => x.Cod == CodBibliotecaConteudo && x.CodBibliotecaConteudo == CodBibliotecaConteudoRelacionadaDestino).FirstOrDefault().Ordem;

            // Equal positions need no change; this also returns early when deleting an origin
            // whose Ordem is 0.
            if (ordemColunaDestino == ordemColunaOrigem) return;

            // Moving up: with origin 5 and destination 2, rows at 2, 3 and 4 become 3, 4 and 5,
            // and the origin takes 2.
            if (ordemColunaOrigem > ordemColunaDestino && !excluindoBibliotecaConteudoRelacionadaOrigem) {
                var colunasRelacionadaAlteradas = _db.crm_TAB_BibliotecaConteudoRelacionadas.Where(b => b.Ordem >= ordemColunaDestino && b.Ordem < ordemColunaOrigem && b.Cod == CodBibliotecaConteudo).ToList();
                foreach (var coluna in colunasRelacionadaAlteradas) {
                    coluna.Ordem = coluna.Ordem + 1;
                    _db.Entry(coluna).Property(x => x.Ordem).IsModified = true;
                }
            }
            else {
                // Moving down or deleting: with origin 2 and destination 5, rows 3, 4 and 5 become
                // 2, 3 and 4; when deleting, every row above the origin drops by one.
                var colunasRelacionadaAlteradas = _db.crm_TAB_BibliotecaConteudoRelacionadas.Where(b => b.Ordem > ordemColunaOrigem && ((excluindoBibliotecaConteudoRelacionadaOrigem == true) ? true : (b.Ordem <= ordemColunaDestino)) && b.Cod == CodBibliotecaConteudo).ToList();
                foreach (var coluna in colunasRelacionadaAlteradas) {
                    coluna.Ordem = coluna.Ordem - 1;
                    _db.Entry(coluna).Property(x => x.Ordem).IsModified = true;
                }
            }

            // The origin's own Ordem is left untouched when it is being deleted.
            if (!excluindoBibliotecaConteudoRelacionadaOrigem) {
                relacionadaOrigem.Ordem = ordemColunaDestino;
                _db.Entry(relacionadaOrigem).Property(x => x.Ordem).IsModified = true;
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }

}
