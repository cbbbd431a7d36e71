/*
 * Turns an MV_EcommerceStatusIntegracao into a tracked TAB_EcommerceStatusIntegracao, inserting a
 * new row or updating the one whose Cod matches, depending on Editar. Both paths copy the two
 * status strings and run Validar with the matching validation type. They save only when
 * persisteEntidade is true, so several rows can be staged on one shared context and saved
 * together.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao
{
    public class GravarStatusIntegracao
    {
        private DataBaseEntities _db;

        public GravarStatusIntegracao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_EcommerceStatusIntegracao Gravar(MV_EcommerceStatusIntegracao mvEcommerceStatusIntegracao, TAB_ECommerce eCommerce, bool persisteEntidade)
        {
            try
            {
                TAB_EcommerceStatusIntegracao tabEcommerceStatusIntegracao = new TAB_EcommerceStatusIntegracao();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inclusao;

                // The parent is set on the fresh object, but when Editar is true the variable is
                // then replaced by the found row. On updates the passed eCommerce is therefore not
                // applied, and the row keeps the parent it already had.
                if (eCommerce != null)
                    tabEcommerceStatusIntegracao.TAB_ECommerce = eCommerce;

                if (mvEcommerceStatusIntegracao.Editar)
                {
                    tabEcommerceStatusIntegracao = _db.TAB_EcommerceStatusIntegracao.Find(mvEcommerceStatusIntegracao.Cod);

                    if (tabEcommerceStatusIntegracao == null)
                        throw new RegraDeNegocioException("Status de Integração não foi encontrada para realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.EdicaoSemEntidade;
                }

                tabEcommerceStatusIntegracao.StatusSistema = mvEcommerceStatusIntegracao.StatusSistema;
                tabEcommerceStatusIntegracao.StatusIntegracao = mvEcommerceStatusIntegracao.StatusIntegracao;

                // Validation runs before Add, so a new row that fails it never enters the context.
                tabEcommerceStatusIntegracao.Validar(tipoDeValidacao, _db);

                // A row returned by Find is already tracked; setting its state to Modified marks
                // every column as changed, so SaveChanges writes them all.
                if (mvEcommerceStatusIntegracao.Editar)
                    _db.Entry(tabEcommerceStatusIntegracao).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_EcommerceStatusIntegracao.Add(tabEcommerceStatusIntegracao);

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }

                return tabEcommerceStatusIntegracao;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are caught and rethrown with the same message and
                // the original as inner exception; any other exception passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
