/*
 * Creates one lote for a conformity term. It copies the parent reference and the lote text,
 * validates the result as an insert and adds it to the shared context. It saves only when
 * persisteEntidade is true. It has no update path.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class GravarTermosDeConformidadeLotes
    {
        DataBaseEntities _db;

        public GravarTermosDeConformidadeLotes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_SementesTermosConformidadeLotes Gravar(MV_TermosConformidadeLotes mvSementesTermosConformidadeLotes, bool persisteEntidade)
        {
            try
            {
                TAB_SementesTermosConformidadeLotes tabSementesTermosConformidadeLotes = new TAB_SementesTermosConformidadeLotes();
                RepositorioEF<TAB_SementesTermosConformidadeLotes> _repositorio = new RepositorioEF<TAB_SementesTermosConformidadeLotes>() { Context = _db };

                var tipoValidacao = TipoDeValidacao.Insert;
                tabSementesTermosConformidadeLotes = new TAB_SementesTermosConformidadeLotes();
                // Linking through the navigation property lets the lote be saved together with a
                // parent that is still new in the same context.
                tabSementesTermosConformidadeLotes.TAB_SementesTermosConformidade = mvSementesTermosConformidadeLotes.TAB_SementesTermosConformidade;
                tabSementesTermosConformidadeLotes.Lote = mvSementesTermosConformidadeLotes.Lote;
                
                // Validation runs before the Add, so a rejected lote is never tracked.
                tabSementesTermosConformidadeLotes.Validar(tipoValidacao, _db);

                _db.TAB_SementesTermosConformidadeLotes.Add(tabSementesTermosConformidadeLotes);

                if (persisteEntidade)
                    _db.SaveChanges();

                return tabSementesTermosConformidadeLotes;
            }
            catch (RegraDeNegocioException exception)
            {
                // Business-rule errors are rethrown with the same message and the original kept as
                // the inner exception.
                throw new RegraDeNegocioException($"{exception.Message}", exception);
            }
        }
    }
}
