/*
 * Applies a batch-maintenance edit to one existing product and can save it with an audit entry.
 * Gravar loads TAB_Produtos by the view model's Cod, copies a fixed set of fields and validates
 * the result as an edit. It then marks the entity Modified. When persisteEntidade is true, it
 * records an audit entry listing the descriptions of the changed Campos values and calls
 * SaveChanges. Passing false leaves the changes pending on the shared context so that a later call
 * can save several products at once.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes.Entidades;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens.Exception;
    using System;
    using System.Collections.Generic;
    using System.Linq;

    public class GravarProdutos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null context is replaced by a new DataBaseEntities.
        /// </summary>
        public GravarProdutos(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        /// <summary>
        /// camposAtualizar holds integer values of the Campos enum; it is read only when
        /// persisteEntidade is true, and then it must not be null.
        /// </summary>
        public void Gravar(MV_Produtos mvProdutos, List<int> camposAtualizar, bool persisteEntidade)
        {
            try
            {
                TAB_Produtos produto = this._db.TAB_Produtos.Find(mvProdutos.Cod);
                // An unknown Cod is skipped without error, but the audit and save step below still
                // runs.
                if(produto != null)
                {
                    // A null fiscal category is stored as 0.
                    produto.CodProdutosCategoriaFiscal = mvProdutos.CodProdutosCategoriasFiscal.GetValueOrDefault();
                    produto.CodCategorias = mvProdutos.CodProdutosCategorias;
                    produto.GrupoSimilaridade = mvProdutos.GrupoSimilaridade;
                    produto.CodProdutosGrupos = mvProdutos.CodProdutosGrupos;
                    produto.CodProdutosMarcas = mvProdutos.CodProdutosMarcas;
                    produto.NCM = mvProdutos.NCM;
                    produto.UnidadeVenda = mvProdutos.UnidadeVenda;
                    produto.UnidadeCompra = mvProdutos.UnidadeCompra;
                    produto.PesoBruto = mvProdutos.PesoBruto;
                    produto.PesoLiquido = mvProdutos.PesoLiquido;
                    produto.PermiteVendaFracionada = ConversorHelper.Byte(mvProdutos.PermiteVendaFracionada);
                    produto.Ativo = mvProdutos.Ativo;
                    produto.CertificadoInmetro = mvProdutos.CertificadoInmetro;
                    produto.ValidadeCertificadoInmetro = mvProdutos.ValidadeCertificadoInmetro;
                    produto.AliquotaImpostoImportacao = mvProdutos.AliquotaImpostoImportacao;
                    try
                    {
                        produto.Validar(TipoDeValidacao.Edicao, _db, true);
                    }
                    catch (RegraDeNegocioException ex)
                    {
                        // The rethrown message names the product code, and the original exception
                        // is not kept as an inner exception.
                        throw new RegraDeNegocioException($"Não foi possível atualizar o produto {mvProdutos.Cod}. {ex.Message} Realize os ajustes necessários e atualize novamente todos os produtos.");
                    }
                    
                    // Marking the whole entity Modified makes the update include every column, not
                    // just the ones copied above.
                    this._db.Entry(produto).State = System.Data.Entity.EntityState.Modified;
                }

                if (persisteEntidade)
                {
                    List<string> camposAtualizados = new List<string>();
                    foreach (int campo in camposAtualizar)
                        camposAtualizados.Add(EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<Campos>(campo), true));
                    new Auditoria(_db).Gravar(Auditoria.Acao.Alterou, "Realizou manutenção de produtos em lote. [Informações: " + String.Join(", ", camposAtualizados) + "]", "ProdutosManutencoes", String.Empty, String.Empty, false);
                    // Called after the audit entry is recorded, so it also commits any changes
                    // pending from earlier calls made with persisteEntidade false.
                    this._db.SaveChanges();
                }
            }
            catch(RegraDeNegocioException ex)
            {
                // Business exceptions are rethrown with the same message; other exceptions pass
                // through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
