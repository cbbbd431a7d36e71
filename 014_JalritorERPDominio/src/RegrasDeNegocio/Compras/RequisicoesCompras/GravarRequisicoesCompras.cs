/*
 * Inserts or updates a purchase requisition from MV_RequisicoesCompras. A positive Cod selects an
 * update of the existing row. Zero or less selects an insert, which also sets Situacao to Normal
 * and replaces the model's file and product lists with those fetched for argument 0. Scalar fields
 * are then copied, each listed file and product is unlinked from its user and added to the
 * requisition, and validation runs. SaveChanges is called only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras
{
    public class GravarRequisicoesCompras
    {
        private DataBaseEntities _db;

        public GravarRequisicoesCompras(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RequisicoesCompras Gravar(MV_RequisicoesCompras mvRequisicoesCompras, bool persisteEntidade)
        {
            try
            {
                var requisicaoCompra = new TAB_RequisicoesCompras();
                var tipoDeValidacao = TipoDeValidacao.Insert;

                // Example: Cod 15 loads row 15 and validates as Update; Cod 0 keeps the new entity
                // and validates as Insert.
                if (mvRequisicoesCompras.Cod > 0)
                {
                    requisicaoCompra = _db.TAB_RequisicoesCompras.Find(mvRequisicoesCompras.Cod);

                    if (requisicaoCompra == null)
                        throw new RegraDeNegocioException("Requisição de compra não encontrada!");

                    tipoDeValidacao = TipoDeValidacao.Update;
                }
                else
                {
                    // Situacao is set only on insert. An update keeps the stored value, since
                    // Situacao is not among the copied fields.
                    requisicaoCompra.Situacao = RequisicoesComprasSituacao.Normal;

                    // Whatever the caller put in Arquivos and Produtos is overwritten on this
                    // path. The same context is handed to both lookups.
                    mvRequisicoesCompras.Arquivos = new Arquivos.PesquisarArquivos(_db).RetornaArquivosPendentesUsuario(0);
                    mvRequisicoesCompras.Produtos = new Produtos.PesquisarProdutos(_db).RetornaProdutosPendentesUsuario(0);
                }

                requisicaoCompra.Status = mvRequisicoesCompras.Status;
                requisicaoCompra.CodEmpresas = mvRequisicoesCompras.CodEmpresas;
                requisicaoCompra.CodFuncionarios = mvRequisicoesCompras.CodFuncionarios;
                requisicaoCompra.CodCentrosCusto = mvRequisicoesCompras.CodCentrosCusto;
                requisicaoCompra.CodSubCentrosCusto = mvRequisicoesCompras.CodSubCentrosCusto;
                requisicaoCompra.Prioridade = mvRequisicoesCompras.Prioridade;
                requisicaoCompra.Justificativa = mvRequisicoesCompras.Justificativa;
                requisicaoCompra.DataDesejada = mvRequisicoesCompras.DataDesejada;
                requisicaoCompra.DataRequisicao = mvRequisicoesCompras.DataRequisicao;

                // On update the caller's lists are used as given; with the constructor's empty
                // lists nothing is attached.
                foreach (var arquivos in mvRequisicoesCompras.Arquivos)
                {
                    // Clearing CodUsuarios and setting CodRequisicoesCompras moves each row from a
                    // user onto this requisition. On insert, Cod still holds the new entity's
                    // initial value here, so the link also rests on adding the row to the
                    // requisition's collection.
                    arquivos.CodUsuarios = null;
                    arquivos.CodRequisicoesCompras = requisicaoCompra.Cod;

                    requisicaoCompra.TAB_RequisicoesComprasArquivos.Add(arquivos);
                }

                foreach (var produtos in mvRequisicoesCompras.Produtos)
                {
                    produtos.CodUsuarios = null;
                    produtos.CodRequisicoesCompras = requisicaoCompra.Cod;

                    requisicaoCompra.TAB_RequisicoesComprasProdutos.Add(produtos);
                }

                // Validation sees the copied fields together with the attached files and products.
                requisicaoCompra.Validar(tipoDeValidacao, _db, "");

                // Chooses by tipoDeValidacao rather than re-reading Cod, so the save path always
                // matches the validation that ran.
                if (tipoDeValidacao == TipoDeValidacao.Update)
                    _db.Entry(requisicaoCompra).State = EntityState.Modified;
                else
                    _db.TAB_RequisicoesCompras.Add(requisicaoCompra);

                if (persisteEntidade)
                    _db.SaveChanges();

                return requisicaoCompra;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rewrapped with the same message; other exceptions pass
                // through.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
