/*
 * Removes one approval group by key after it passes its own validation against the same context.
 * The removal is written only when persisteEntidade is true; otherwise the caller must call
 * SaveChanges on the shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes
{
    public class ExcluirGruposAprovacoes
    {
        private DataBaseEntities _db = null;
        public ExcluirGruposAprovacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade = false)
        {
            TAB_GruposAprovacoes GruposAprovacoes = _db.TAB_GruposAprovacoes.Find(cod);

            if (GruposAprovacoes == null)
                throw new RegraDeNegocioException("Grupo de aprovações não encontrado para ser excluído.");

            // Validation runs before Remove, so if it throws, nothing is marked for deletion.
            GruposAprovacoes.Validar(Jalritor.Util.TipoDeValidacao.ClienteAD, _db);

            _db.TAB_GruposAprovacoes.Remove(GruposAprovacoes);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
