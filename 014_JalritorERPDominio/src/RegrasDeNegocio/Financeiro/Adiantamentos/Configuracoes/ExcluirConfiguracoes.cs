/*
 * Deletes one advance-payment setting by key. It loads the row and throws RegraDeNegocioException
 * when it does not exist. It then runs the entity's EXCLUI validation against the same context and
 * removes the row, saving at once unless the caller asks to defer.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using Jalritor.Util.UI.Mensagens;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes
{
    public class ExcluirConfiguracoes
    {
        private DataBaseEntities _db;

        public ExcluirConfiguracoes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codConfiguracoes, bool persisteEntidade = true)
        {
            var adiantamentosConfiguracoes = _db.TAB_FinanceiroAdiantamentosConfiguracoes.Find(codConfiguracoes);

            if (adiantamentosConfiguracoes == null)
                throw new RegraDeNegocioException("Configuração não encontrada para realizar a exclusão.");

            adiantamentosConfiguracoes.Validar(TipoDeValidacao.EXCLUI, _db);

            _db.TAB_FinanceiroAdiantamentosConfiguracoes.Remove(adiantamentosConfiguracoes);

            // With persisteEntidade false the removal stays pending in the context, so a caller
            // sharing that context can commit it together with other changes.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
