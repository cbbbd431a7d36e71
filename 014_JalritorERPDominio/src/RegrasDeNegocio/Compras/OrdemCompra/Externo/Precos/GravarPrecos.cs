/*
 * Writes a supplier's price for one purchase order item, received through an external access link.
 * Gravar loads the price row by Cod or starts a new one. It copies unit value, discounts, taxes,
 * NCM and observation from MV_Precos and validates the row with the shared context. It then marks
 * the row modified or adds it, and saves only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos
{   
    public class GravarPrecos
    {
        private DataBaseEntities _db;

        public GravarPrecos(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public ModelERP.TAB_OrdemCompraPrecosExterno Gravar(MV_Precos mvPrecos, bool persisteEntidade)
        {
            try
            {
                ModelERP.TAB_OrdemCompraPrecosExterno entidade;
                var tipoValidacao = Util.TipoDeValidacao.INSERT;

                if (mvPrecos.Cod > 0)
                {
                    // A Cod that matches no row stops here with a business error, which the catch
                    // below rethrows wrapped.
                    entidade = this._db.TAB_OrdemCompraPrecosExterno.Find(mvPrecos.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Item de cotação de compra não encontrado!");

                    tipoValidacao = Util.TipoDeValidacao.CHANGE;
                }
                else
                {
                    entidade = new ModelERP.TAB_OrdemCompraPrecosExterno();
                }


                // Only these fields reach the entity; Referencia, Marca, Quantidade, ValorTotal
                // and the other descriptive fields of MV_Precos are ignored here.
                entidade.CodOrdemCompraAcessoExterno = mvPrecos.CodOrdemCompraAcessoExterno;
                entidade.CodOrdemCompraItens = mvPrecos.CodOrdemCompraItens;
                entidade.ValorUnitario = mvPrecos.ValorUnitario;
                entidade.DescontoPercentual = mvPrecos.DescontoPercentual;
                entidade.DescontoUnitario = mvPrecos.DescontoUnitario;
                entidade.IPI = mvPrecos.IPI;
                entidade.ST = mvPrecos.ST;
                entidade.ICMS = mvPrecos.ICMS;
                entidade.NCM = mvPrecos.NCM;
                entidade.Observacao = mvPrecos.Observacao;
                                
                // Validation runs after the copy, so it sees the new values, and before Add, so a
                // rejected new price never enters the context.
                entidade.Validar(tipoValidacao, this._db);

                if (tipoValidacao == Util.TipoDeValidacao.CHANGE)
                    this._db.Entry(entidade).State = EntityState.Modified;
                else
                    this._db.TAB_OrdemCompraPrecosExterno.Add(entidade);

                // When persisteEntidade is false, several prices can be gathered on the same
                // context and committed by one SaveChanges call.
                if (persisteEntidade)
                    this._db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
