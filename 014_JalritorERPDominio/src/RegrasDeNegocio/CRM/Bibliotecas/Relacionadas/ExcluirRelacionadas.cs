/*
 * Removes one relation between a library entry and a related entry, found by owner Cod and related
 * CodBibliotecaConteudo, after delete validation, saving only when asked.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas {
    public class ExcluirRelacionadas {
        private DataBaseEntities _db;

        public ExcluirRelacionadas(DataBaseEntities db = null) {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codBibliotecaConteudo, int codBibliotecaConteudoRelacionadas, bool persisteEntidade = true) {
            var registro = _db.crm_TAB_BibliotecaConteudoRelacionadas.Where(x => x.Cod == codBibliotecaConteudo && x.CodBibliotecaConteudo == codBibliotecaConteudoRelacionadas).FirstOrDefault();

            // A missing pair is reported as a business-rule error rather than ignored.
            if (registro == null)
                throw new RegraDeNegocioException("Biblioteca não foi encontrada para realizar a exclusão.");

            registro.Validar(TipoDeValidacao.Excluir, _db);
            _db.crm_TAB_BibliotecaConteudoRelacionadas.Remove(registro);

            // With persisteEntidade false the removal stays pending on the context until the
            // caller saves, so it can share one SaveChanges with a ReordenarColunas call on the
            // same context.
            if (persisteEntidade)
                _db.SaveChanges();

        }
    }
}
