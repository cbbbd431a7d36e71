// Writes a component of a service order's product line, as GravarProdutosComponentes routes it; written
// like the order items' GravarComponentes.
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes
{
    internal class GravarComponentes
    {
        private DataBaseEntities _db;

        public GravarComponentes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// A Cod above zero updates the stored component (and fails if it is gone); otherwise a new
        /// one is added. The line object, when given, wins over CodItens.
        /// </summary>
        public TAB_OrdensServicosNewProdutosComponentes Gravar(MV_ProdutosComponentes produtosComponentes, bool persisteEntidade = true)
        {
            try
            {
                // The routine starts from a fresh entity and swaps in the stored one only when Cod
                // is above zero. A Cod of 0 or below always inserts.
                var componente = new TAB_OrdensServicosNewProdutosComponentes();
                var tipoValidacao = TipoDeValidacao.Novo;
                if (produtosComponentes.Cod > 0)
                {
                    // Find returns an entity the context already tracks, so the field assignments
                    // below change that tracked instance.
                    componente = _db.TAB_OrdensServicosNewProdutosComponentes.Find(produtosComponentes.Cod);
                    if (componente == null)
                        throw new RegraDeNegocioException("Cadastro do componente não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Alterar;
                }

                // Setting the navigation property ties the component to that line object itself.
                // Entity Framework then fills the key from the line when both are saved together.
                if (produtosComponentes.TAB_OrdensServicosNewProdutos != null)
                    componente.TAB_OrdensServicosNewProdutos = produtosComponentes.TAB_OrdensServicosNewProdutos;
                else
                    componente.CodOrdensServicosNewProdutos = produtosComponentes.CodItens;
                componente.CodProdutos = produtosComponentes.CodProdutos;
                componente.Quantidade = produtosComponentes.Quantidade;
                componente.Lote = produtosComponentes.LoteGrade;

                // Validation runs after every field is copied, in the mode chosen above (Novo or
                // Alterar).
                componente.Validar(tipoValidacao, _db);

                // An update is marked Modified as a whole entity. A new component is added to the
                // set instead.
                if (tipoValidacao == TipoDeValidacao.Alterar)
                    _db.Entry(componente).State = EntityState.Modified;
                else
                    _db.TAB_OrdensServicosNewProdutosComponentes.Add(componente);

                // With persisteEntidade false the insert or update stays pending until the caller
                // saves.
                if (persisteEntidade)
                    _db.SaveChanges();
                return componente;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business errors are rethrown with the same message and the original as inner
                // exception. Other exceptions pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
