/*
 * Creates a purchase order with its items from the products of an existing purchase requisition.
 * Gravar reserves the two order tables, then checks user access, that the company is active, that
 * the requisition has products and none is a kit, and that the requisition awaits quotation; each
 * failed check throws RegraDeNegocioException. It then numbers the order and its items from the
 * repositories, attaches the items to the order and adds it to the context. Only when asked to
 * persist does it save and move the requisition to EmCotacao, and the reservation is released on
 * every path once the try is entered.
 */
#region Usings

using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra
{
    public class GravarOrdemCompra
    {
        /// <summary>
        /// Context behind every query, repository and helper in Gravar; passing one in lets the
        /// caller share pending changes and the save with other work.
        /// </summary>
        private DataBaseEntities _db;

        public GravarOrdemCompra(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// With persisteEntidade false the new order is only added to _db: nothing is saved and the
        /// requisition keeps its status.
        /// </summary>
        public void Gravar(MV_OrdemCompra ordemCompra, bool persisteEntidade)
        {
            List<string> listaTabelasUso = new List<string>();

            TAB_OrdemCompra novaOrdemCompra = new TAB_OrdemCompra();
            TAB_OrdemCompraItens ordemCompraItem;
            List<TAB_OrdemCompraItens> listaOrdemCompraItens = new List<TAB_OrdemCompraItens>();


            listaTabelasUso.Add("TAB_OrdemCompra");
            listaTabelasUso.Add("TAB_OrdemCompraItens");




            // Runs before the try, so a failure here skips the Liberar in finally; both table
            // names are reserved on the same context the repositories use.
            TabelasEmUso.Reservar(ref _db,listaTabelasUso,0,300);

            RepositorioEF<TAB_OrdemCompra> repoItem = new RepositorioEF<TAB_OrdemCompra>()
            {
                Context = _db
            };

            RepositorioEF<TAB_OrdemCompraItens> repoOrdemCompraItem = new RepositorioEF<TAB_OrdemCompraItens>()
            {
                Context = _db
            };

            try
            {
                Menu menu = new Menu(_db);

                if (!menu.VerificaAcesso(370))
                    throw new RegraDeNegocioException("Não foi possível gerar cotação de compra, usuário sem acesso.");

                //checar se a empresa informada esta ativa.
                var empAtiva = _db.TAB_Empresas.Where(emp => emp.Cod == ordemCompra.CodEmpresas).Select(emp => emp.Ativo).FirstOrDefault();

                if (!empAtiva.Bool())
                    throw new RegraDeNegocioException("Empresa informada está desativada.");


                // Inner join with TAB_Produtos, so a requisition line whose product row is missing
                // is dropped; CodProdutosGradeTipo takes the product's CodProdutosGrade.
                var listaItensOC = (from rcp in _db.TAB_RequisicoesComprasProdutos
                    join prod in _db.TAB_Produtos on rcp.CodProdutos equals prod.Cod
                    where rcp.CodRequisicoesCompras == ordemCompra.CodRequisicoesCompras
                    select new MV_OrdemCompraItens()
                    {
                        CodProdutos = rcp.CodProdutos,
                        CodProdutosGradeTipo = prod.CodProdutosGrade,
                        Quantidade = rcp.Quantidade,
                        Observacao = rcp.Observacao
                    }).ToList();


                // A requisition with no product lines, or an unknown requisition code, stops here.
                if(listaItensOC.Count <= 0)
                    throw new RegraDeNegocioException("Nenhum produto adicionado.");

                ConsultarProdutosKit consultarProdutosKit = new ConsultarProdutosKit(_db);
                // A true result for the list of product codes blocks the whole order, not only the
                // kit lines.
                if (consultarProdutosKit.ValidaProdutoKit(listaItensOC.Select(x=> x.CodProdutos).ToList()))
                    throw new RegraDeNegocioException("Não é possível gerar ordens de compra com produtos kit.");

                // The status checked is the one re-read from the database, not the one passed in
                // ordemCompra.
                var statusRequisicao = _db.TAB_RequisicoesCompras.Where(rc => rc.Cod == ordemCompra.CodRequisicoesCompras).Select(rc => rc.Status).FirstOrDefault();
                if (EnumHelper.RetornaEnum<RequisicoesComprasStatus>(ConversorHelper.Int(statusRequisicao)) != RequisicoesComprasStatus.AguardandoCotacao)
                    throw new RegraDeNegocioException(
                        "Para gerar Cotação de Compra a Requisição precisa estar no status Aguardando Cotação");


                // Taken before anything is added, so the order code and the items' CodOrdemCompra
                // agree.
                var codOC = ConversorHelper.Int(repoItem.GetNext(x => x.Cod));

                novaOrdemCompra.Cod = codOC;
                novaOrdemCompra.CodRequisicoesCompras = ordemCompra.CodRequisicoesCompras;
                novaOrdemCompra.CodFuncionarios = ordemCompra.CodFuncionarios;
                novaOrdemCompra.CodEmpresas = ordemCompra.CodEmpresas;
                novaOrdemCompra.CodUsuarios = _db.SessionUser.Cod;
                novaOrdemCompra.Data = ordemCompra.Data;
                // A new order always starts with status 0, whatever ordemCompra.Status holds.
                novaOrdemCompra.Status = 0;
                novaOrdemCompra.CodCentrosCusto = ordemCompra.CodCentrosCusto;
                novaOrdemCompra.CodSubCentrosCusto = ordemCompra.CodSubCentrosCusto;
                novaOrdemCompra.DataSolicitacaoAprovacao = ordemCompra.DataSolicitacaoAprovacao;


                // One GetNext call seeds all item codes, which then rise by one per line since no
                // new item is in the database yet: with 10 and three products the items get 10, 11
                // and 12.
                var codOrdemCompraItem = ConversorHelper.Int(repoOrdemCompraItem.GetNext(x => x.Cod));

                foreach (var newOcItem in listaItensOC)
                {
                    ordemCompraItem = new TAB_OrdemCompraItens()
                    {
                        Cod = codOrdemCompraItem,
                        CodOrdemCompra = novaOrdemCompra.Cod,
                        CodProdutos = newOcItem.CodProdutos,
                        Quantidade = newOcItem.Quantidade,
                        CodProdutosGradeTipo = newOcItem.CodProdutosGradeTipo,
                        Observacoes = newOcItem.Observacao
                    };

                    listaOrdemCompraItens.Add(ordemCompraItem);
                    codOrdemCompraItem = codOrdemCompraItem + 1;
                }

                // Items hang off the order's navigation collection, so adding the order below also
                // adds them.
                novaOrdemCompra.TAB_OrdemCompraItens = listaOrdemCompraItens;

                _db.TAB_OrdemCompra.Add(novaOrdemCompra);

                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    // Runs only after SaveChanges succeeds, on the same context, so the
                    // requisition moves to EmCotacao only once the order exists.
                    new AlterarStatusRequisicoesCompras(_db).AlterarStatus(ordemCompra.CodRequisicoesCompras, RequisicoesComprasStatus.EmCotacao);
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Business errors are rethrown with the same message and the original as inner
                // exception; other exceptions leave unwrapped, and the finally still releases the
                // reservation either way.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                TabelasEmUso.Liberar(ref _db, 0);
            }
        }
    }
}
