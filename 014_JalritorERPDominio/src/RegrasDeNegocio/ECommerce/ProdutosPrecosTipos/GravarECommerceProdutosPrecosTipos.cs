/*
 * Inserts or updates a TAB_ECommerceProdutosPrecosTipos row from an
 * MV_EcommerceProdutosPrecosTipos. A positive Cod loads the existing row, and otherwise a new one
 * is built. IntegracaoID and CodProdutosPrecosTipos are copied in both cases, and the entity
 * validates itself for the chosen operation. It is then added or marked modified on _db, and saved
 * only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos
{
    public class GravarECommerceProdutosPrecosTipos
    {
        private DataBaseEntities _db;

        public GravarECommerceProdutosPrecosTipos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_ECommerceProdutosPrecosTipos Gravar(MV_EcommerceProdutosPrecosTipos mvEcommerceProdutosPrecosTipos, bool persisteEntidade)
        {
            try
            {
                TAB_ECommerceProdutosPrecosTipos tabECommerceProdutosPrecosTipos;
                // The operation starts as insert and switches to update only after an existing row
                // is found, so Cod 0 or negative always inserts.
                var tipoDeValidacao = TipoDeValidacao.Inserir;
                if (mvEcommerceProdutosPrecosTipos.Cod > 0)
                {
                    tabECommerceProdutosPrecosTipos = _db.TAB_ECommerceProdutosPrecosTipos.Find(mvEcommerceProdutosPrecosTipos.Cod);
                    if (tabECommerceProdutosPrecosTipos == null) throw new RegraDeNegocioException("Tabela de preço do e-commerce não encontrada!");
                    tipoDeValidacao = TipoDeValidacao.Atualizar;
                }
                else
                {
                    tabECommerceProdutosPrecosTipos = new TAB_ECommerceProdutosPrecosTipos();
                    // CodECommerce is set only on insert, so an update keeps the row under its
                    // original e-commerce whatever the input carries.
                    tabECommerceProdutosPrecosTipos.CodECommerce = mvEcommerceProdutosPrecosTipos.CodECommerce;
                }
                tabECommerceProdutosPrecosTipos.IntegracaoID = mvEcommerceProdutosPrecosTipos.IntegracaoID;
                tabECommerceProdutosPrecosTipos.CodProdutosPrecosTipos = mvEcommerceProdutosPrecosTipos.CodProdutosPrecosTipos;

                tabECommerceProdutosPrecosTipos.Validar(tipoDeValidacao, _db);

                if (tipoDeValidacao == Jalritor.Util.TipoDeValidacao.Atualizar)
                {
                    // Marking Modified flags every property, so the update writes all columns of
                    // the row.
                    _db.Entry(tabECommerceProdutosPrecosTipos).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    _db.TAB_ECommerceProdutosPrecosTipos.Add(tabECommerceProdutosPrecosTipos);
                }
                if (persisteEntidade)
                    _db.SaveChanges();
                return tabECommerceProdutosPrecosTipos;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business exceptions are rethrown with the same message and the original as inner
                // exception. Others propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
