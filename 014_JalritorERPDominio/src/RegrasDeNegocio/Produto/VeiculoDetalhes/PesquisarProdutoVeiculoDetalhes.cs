/*
 * Looks up one vehicle-detail row by primary key through the context's Find, using a
 * caller-supplied context or a new one, and turns a missing row into a business-rule exception
 * instead of returning null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes
{
    public class PesquisarProdutoVeiculoDetalhes
    {
        private DataBaseEntities db;

        public PesquisarProdutoVeiculoDetalhes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_ProdutosVeiculosDetalhes Pesquisar(int cod)
        {
            TAB_ProdutosVeiculosDetalhes veiculoDetalhe = this.db.TAB_ProdutosVeiculosDetalhes.Find(cod);

            if (veiculoDetalhe == null)
                throw new RegraDeNegocioException("Detalhes do veículo não encontrado.");

            return veiculoDetalhe;
        }
    }
}
