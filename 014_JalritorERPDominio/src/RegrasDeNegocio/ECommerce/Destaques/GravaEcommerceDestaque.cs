/*
 * Inserts or updates a TAB_EcommerceDestaques row from an MV_EcommerceDestaques. A positive Cod
 * loads the existing row to update, and any other Cod builds a new one. Descricao and CodEcommerce
 * are copied, and the entity validates itself for the chosen operation. It is then added or marked
 * modified on _db, and saved when persiste is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques
{
    public class GravaEcommerceDestaque
    {
        public DataBaseEntities _db;

        public GravaEcommerceDestaque(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }
        public TAB_EcommerceDestaques Gravar(MV_EcommerceDestaques mvEcommerceDestaques, bool persiste)
        {
            try
            {
                TAB_EcommerceDestaques tabEcommerceDestaques;
                Jalritor.Util.TipoDeValidacao tipoDeValidacao;

                // Cod 0 or negative means insert. Cod 5 with no row 5 throws instead of inserting.
                if (mvEcommerceDestaques.Cod > 0)
                {
                    tabEcommerceDestaques = _db.TAB_EcommerceDestaques.Find(mvEcommerceDestaques.Cod);
                    if (tabEcommerceDestaques == null)
                    {
                        throw new RegraDeNegocioException("Destaque não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    }
                    tipoDeValidacao = TipoDeValidacao.Atualizar;
                }
                else
                {
                    tipoDeValidacao = TipoDeValidacao.Inserir;
                    tabEcommerceDestaques = new TAB_EcommerceDestaques();
                }

                tabEcommerceDestaques.Descricao = mvEcommerceDestaques.Descricao;
                tabEcommerceDestaques.CodEcommerce = mvEcommerceDestaques.CodEcommerce;

                // Validation runs before Add, so a failing rule on an insert leaves nothing new
                // tracked by _db.
                tabEcommerceDestaques.Validar(tipoDeValidacao, _db);

                if (tipoDeValidacao == TipoDeValidacao.Atualizar)
                {
                    // Setting Modified flags every property, so the update writes all columns and
                    // not only the two copied above.
                    _db.Entry(tabEcommerceDestaques).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    _db.TAB_EcommerceDestaques.Add(tabEcommerceDestaques);
                }
                if (persiste)
                {
                    _db.SaveChanges();
                }
                return tabEcommerceDestaques;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business exceptions are rethrown with the same message and the original as inner
                // exception. Other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
