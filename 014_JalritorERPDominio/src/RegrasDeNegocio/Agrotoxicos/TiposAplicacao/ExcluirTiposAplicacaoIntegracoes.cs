using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class ExcluirTiposAplicacaoIntegracoes
    {
        private DataBaseEntities _db;

        public ExcluirTiposAplicacaoIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Método que realiza a exclusão de uma integração de um tipo de aplicação
        /// </summary>
        /// <param name="codTiposAplicacaoIntegracoes">Chave primária da tabela</param>
        public void Excluir(int codTiposAplicacaoIntegracoes, bool persisteEntidade = true)
        {
            // Find returns an entity already tracked by _db if there is one, and otherwise queries
            // the database.
            var cfopServico = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.Find(codTiposAplicacaoIntegracoes);
            if (cfopServico == null)
                throw new RegraDeNegocioException("Integração estadual não foi encontrada para realizar a exclusão.");

            // Validation runs before Remove, so a rule failure throws and nothing is marked for
            // deletion.
            cfopServico.Validar(TipoDeValidacao.Excluir, _db);

            _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.Remove(cfopServico);
            // With persisteEntidade false, the removal stays pending until the caller saves the
            // shared context.
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Método que realiza a exclusão de integrações de um tipo de aplicação
        /// </summary>
        /// <param name="listCodTiposAplicacaoIntegracoes">Chaves primárias da tabela</param>
        public void Excluir(List<int> listCodTiposAplicacaoIntegracoes, bool persisteEntidade = true)
        {
            // Each code is removed without saving, and one save at the end commits them together.
            // A missing or invalid code throws and stops the loop, and earlier removals stay
            // pending without being saved.
            foreach (var cod in listCodTiposAplicacaoIntegracoes)
            {
                Excluir(cod, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
