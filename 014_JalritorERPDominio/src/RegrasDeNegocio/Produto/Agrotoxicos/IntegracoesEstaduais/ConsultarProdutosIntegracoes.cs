/*
 * Reads the state integration entries recorded for one product and shapes them into
 * ProdutosIntegracoes objects. The query is only composed here and runs when the caller enumerates
 * it, so filters or paging added by the caller still execute in the database.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais
{
    public class ConsultarProdutosIntegracoes
    {
        private DataBaseEntities _db;

        public ConsultarProdutosIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Filters by product key, so an unknown codProdutos yields an empty sequence rather than
        /// an error. A missing description falls back to the code as text: a row with
        /// CodigoIntegracao 42 and no DescricaoIntegracao shows "42". DescricaoVolumeEmbalagem
        /// falls back the same way from CodigoVolumeEmbalagem.
        /// </summary>
        public IQueryable<ProdutosIntegracoes> CarregarDados(int codProdutos)
        {
            var query = _db.TAB_ProdutosAgrotoxicosIntegracoes.Where(integracoes => integracoes.CodProdutos == codProdutos)
                                                              .Select(integracoes =>
                                                                    new ProdutosIntegracoes()
                                                                        {
                                                                            Cod = integracoes.Cod
                                                                            ,CodProdutos = integracoes.CodProdutos
                                                                            ,TipoIntegracao = integracoes.TipoIntegracao
                                                                            ,CodigoIntegracao = integracoes.CodigoIntegracao
                                                                            ,DescricaoIntegracao = integracoes.DescricaoIntegracao == null ? integracoes.CodigoIntegracao.ToString() : integracoes.DescricaoIntegracao
                                                                            ,CodigoVolumeEmbalagem = integracoes.CodigoVolumeEmbalagem
                                                                            ,DescricaoVolumeEmbalagem = integracoes.DescricaoVolumeEmbalagem == null ? integracoes.CodigoVolumeEmbalagem.ToString() : integracoes.DescricaoVolumeEmbalagem
                                                                        });

            // Sorted by integration type, then by code within each type, so rows of one type stay
            // together.
            query = query.OrderBy(x => x.TipoIntegracao).ThenBy(x => x.CodigoIntegracao);            
                                                                        

            return query;
        }
    }
}
