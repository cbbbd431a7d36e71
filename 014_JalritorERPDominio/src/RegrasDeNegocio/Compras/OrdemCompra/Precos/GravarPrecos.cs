/*
 * Saves a price for a purchase-order item and client, reusing the existing row for that pair when
 * the caller gives no key. New rows get their key from the repository's GetNext over Cod, with an
 * offset for unsaved batches. The entity is then validated and staged in the context as added or
 * modified, and it is saved only when persisteEntidade is true.
 */
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Precos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Itens;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Precos
{
    public class GravarPrecos
    {
        private DataBaseEntities _db;

        public GravarPrecos(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        /// <summary>
        /// Grava preço única da forma que for necessário.
        /// </summary>
        /// <param name="mvPrecos"></param>
        /// <param name="persisteEntidade">persiste entidade no banco</param>
        /// <returns></returns>
        public TAB_OrdemCompraPrecos Gravar(MV_Precos mvPrecos, bool persisteEntidade, int indice = 1)
        {
            try
            {
                var rep = new RepositorioEF<TAB_OrdemCompraPrecos>() { Context = _db };
                TipoDeValidacao tipo = TipoDeValidacao.Cadastrar;
                
                // With Cod 0, the code matches on the pair CodOrdemCompraItens and CodClientes.
                // FirstOrDefault yields 0 when no row matches, which leads to creating a new row.
                if (mvPrecos.Cod == 0)
                    mvPrecos.Cod = _db.TAB_OrdemCompraPrecos.Where(x=>x.CodOrdemCompraItens == mvPrecos.CodOrdemCompraItens && x.CodClientes == mvPrecos.CodClientes).Select(x=>x.Cod).FirstOrDefault();
                
                TAB_OrdemCompraPrecos preco;

                if (mvPrecos.Cod > 0)
                {
                    preco = _db.TAB_OrdemCompraPrecos.Find(mvPrecos.Cod);

                    if (preco == null)
                        throw new RegraDeNegocioException("Item de cotação de compra não encontrado!");

                    tipo = TipoDeValidacao.Editar;
                }
                else
                {
                    preco = new TAB_OrdemCompraPrecos();
                    preco.Cod = rep.GetNext(x => x.Cod);
                    // When prices are staged without saving, indice shifts the key so each batch
                    // entry gets a different one. For example, GetNext returning 50 with indice 3
                    // gives 52, while indice 1 keeps 50.
                    if (!persisteEntidade && indice > 1)
                        preco.Cod += indice - 1;
                }

                preco.CodOrdemCompraItens = mvPrecos.CodOrdemCompraItens;
                preco.CodClientes = mvPrecos.CodClientes;
                preco.Preco = mvPrecos.Preco;
                preco.IPI = mvPrecos.IPI;
                preco.ICMS = mvPrecos.ICMS;
                preco.ST = mvPrecos.ST;
                preco.NCM = mvPrecos.NCM;
                preco.Desconto = mvPrecos.Desconto;
                preco.DescontoUnitario = mvPrecos.DescontoUnitario;
                preco.Observacao = mvPrecos.Observacao;
                preco.Validar(tipo, _db);

                // Edits mark the whole row Modified; new rows are added with their key already
                // set.
                if (tipo == TipoDeValidacao.Editar) _db.Entry(preco).State = System.Data.Entity.EntityState.Modified;
                else _db.TAB_OrdemCompraPrecos.Add(preco);
                
                if (persisteEntidade)
                    _db.SaveChanges();

                return preco;
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule errors are rewrapped with the same message and the original as
                // inner exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

    }
}
