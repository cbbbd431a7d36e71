/*
 * Deletes one link between an application type and an equipment by key, after running delete
 * validation on the link. Saving can be left to the owner of a shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos
{
    public class ExcluirTiposAplicacaoAgrotoxicosEquipamentos
    {
        private DataBaseEntities _db;
        public ExcluirTiposAplicacaoAgrotoxicosEquipamentos(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            try
            {
                agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos tipoAplicacao = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos.Find(cod);
                // A missing key raises a business-rule exception before validation or removal is
                // attempted.
                if (tipoAplicacao == null)
                    throw new RegraDeNegocioException("Equipamento não foi encontrado para realizar a exclusão.");

                // Validation happens before Remove, so a rejected delete leaves nothing staged in
                // the context.
                tipoAplicacao.Validar(TipoDeValidacao.Excluir, _db);
                _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos.Remove(tipoAplicacao);
                // When persisteEntidade is false, several deletions can be staged on the same
                // context and saved together later.
                if (persisteEntidade) _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are rewrapped; other exceptions propagate
                // unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
