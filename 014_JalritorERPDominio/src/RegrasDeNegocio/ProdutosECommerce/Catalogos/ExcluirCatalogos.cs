using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Catalogos
{
    public class ExcluirCatalogos
    {
        private DataBaseEntities _db;
        public ExcluirCatalogos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Excluir um catalogo de produto
        /// </summary>
        /// <param name="cod"></param>
        /// <param name="persisteEntidade"></param>
        public void Excluir(int cod, bool persisteEntidade)
        {
            // Pesquisa o Catalogo desejado
            TAB_ProdutosECommerceCatalogos catalogo = _db.TAB_ProdutosECommerceCatalogos.Find(cod);
            if (catalogo == null)
                throw new RegraDeNegocioException("Catálogo e-commerce não encontrado.");
            // validar a regra de negócios
            catalogo.Validar(TipoDeValidacao.Exclusao, _db);
            // Excluir o catalogo
            _db.TAB_ProdutosECommerceCatalogos.Remove(catalogo);
            if (persisteEntidade)
                _db.SaveChanges();
        }
        /// <summary>
        /// excluir 1 ou mais catalogos de produto
        /// </summary>
        /// <param name="codgos"></param>
        /// <param name="persisteEntidade"></param>
        public void Excluir(List<int> codgos, bool persisteEntidade)
        {
            // Excluir cada um dos catalogos com o find(cod)
            foreach (int cod in codgos)
            {
                Excluir(cod, persisteEntidade);
            }
        }
    }
}
