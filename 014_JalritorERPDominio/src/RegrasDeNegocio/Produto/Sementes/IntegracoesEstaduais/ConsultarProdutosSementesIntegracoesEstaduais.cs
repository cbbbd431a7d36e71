/*
 * Lists the state integration codes of one product. CarregarDados filters
 * TAB_ProdutosSementesIntegracoesEstaduais by product, projects each row into
 * MV_ProdutosSementesIntegracoesEstaduais and orders the result. The context is the caller's when
 * one is passed, otherwise a new one.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais
{
    public class ConsultarProdutosSementesIntegracoesEstaduais
    {
        private DataBaseEntities _db;

        public ConsultarProdutosSementesIntegracoesEstaduais(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The returned query is deferred, so nothing reaches the database until the caller
        /// enumerates it. A product with no rows yields an empty sequence.
        /// </summary>
        public IQueryable<MV_ProdutosSementesIntegracoesEstaduais> CarregarDados(int codProdutos)
        {
            // A null description falls back to the code as text, so code 4512 without a
            // description lists as "4512".
            var query = _db.TAB_ProdutosSementesIntegracoesEstaduais.Where(integracoes => integracoes.CodProdutos == codProdutos).
                Select(integracoes => new MV_ProdutosSementesIntegracoesEstaduais
                {
                    Cod = integracoes.Cod,
                    CodProdutos = integracoes.CodProdutos,
                    TipoIntegracaoEstadual = integracoes.TipoIntegracaoEstadual,
                    CodIntegracaoEstadual = integracoes.CodIntegracaoEstadual,
                    QuantidadeVolumeEmbalagem = integracoes.QuantidadeVolumeEmbalagem,
                    DescricaoIntegracaoEstadual = integracoes.DescricaoIntegracaoEstadual == null
                                            ? integracoes.CodIntegracaoEstadual.ToString()
                                            : integracoes.DescricaoIntegracaoEstadual,
                });
            // Sorted by integration type first, so rows of one type stay together ordered by code.
            query = query
                .OrderBy(x => x.TipoIntegracaoEstadual)
                .ThenBy(x => x.CodIntegracaoEstadual);

            return query;
        }
    }
}
