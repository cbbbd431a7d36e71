/*
 * Deletes state integration rows by key, either one at a time or as a list, validating each
 * removal before it is queued.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais
{
    public class ExcluirProdutosIntegracoes
    {
        private DataBaseEntities _db;

        public ExcluirProdutosIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws when the key is missing. Validar runs before Remove, so a rejected deletion
        /// leaves the row in place.
        /// </summary>
        public void Excluir(int codProdutosAgrotoxicosIntegracoes, bool persisteEntidade = true)
        {
            var TAB_ProdutosAgrotoxicosIntegracoes = _db.TAB_ProdutosAgrotoxicosIntegracoes.Find(codProdutosAgrotoxicosIntegracoes);

            if (TAB_ProdutosAgrotoxicosIntegracoes == null)
                throw new RegraDeNegocioException("Integração estadual não foi encontrada para realizar a exclusão.");

            TAB_ProdutosAgrotoxicosIntegracoes.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_ProdutosAgrotoxicosIntegracoes.Remove(TAB_ProdutosAgrotoxicosIntegracoes);
            
            if (persisteEntidade)
                _db.SaveChanges();

        }

        /// <summary>
        /// Each item is removed without saving, then one SaveChanges commits them all together. If
        /// any key fails, the loop stops and earlier removals stay pending in the shared context.
        /// An empty list only triggers SaveChanges.
        /// </summary>
        public void Excluir(List<int> listCodProdutosAgrotoxicosIntegracoes, bool persisteEntidade = true)
        {
            foreach (var codProdutosAgrotoxicosIntegracoes in listCodProdutosAgrotoxicosIntegracoes)
                Excluir(codProdutosAgrotoxicosIntegracoes, false);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
