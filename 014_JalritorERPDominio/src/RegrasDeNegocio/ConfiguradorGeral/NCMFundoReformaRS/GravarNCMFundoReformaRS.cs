/*
 * Inserts or updates an NCM and CST pair for the Fundo Reforma RS configuration. The Edit flag,
 * not the value of Cod, chooses between loading the existing row and creating a new one; the
 * entity then runs its validation for that operation and is attached as modified or added, with an
 * optional save.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS
{
    public class GravarNCMFundoReformaRS
    {
        DataBaseEntities db;
        public GravarNCMFundoReformaRS(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this.db = db;
            }
            else
            {
                this.db = new DataBaseEntities();
            }
        }
        public TAB_ConfiguradorGeralNCMFundoReformaRS Gravar(MV_NCMFundoReformaRS ncms, bool PersisteEntidade)
        {
            try
            {
                var NCMFundoReforma = new TAB_ConfiguradorGeralNCMFundoReformaRS();
                var validar = TipoDeValidacao.Incluir;

                if (ncms.Edit)
                {
                    // An edit whose Cod has no row fails here, before any field is copied.
                    NCMFundoReforma = db.TAB_ConfiguradorGeralNCMFundoReformaRS.Find(ncms.Cod);
                    if (NCMFundoReforma == null)
                        throw new RegraDeNegocioException("NCM para Cálculo do Fundo Reforma não encontrando!");

                    validar = TipoDeValidacao.Editar;
                }

                // Only NCM and CST are copied; on an edit the found entity is tracked, so these
                // values stay in the context even if validation throws.
                NCMFundoReforma.NCM = ncms.NCM;
                NCMFundoReforma.CST = ncms.CST;

                NCMFundoReforma.Validar(validar);

                if (ncms.Edit)
                {
                    db.Entry(NCMFundoReforma).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    db.TAB_ConfiguradorGeralNCMFundoReformaRS.Add(NCMFundoReforma);
                }

                if (PersisteEntidade)
                    db.SaveChanges();

                return NCMFundoReforma;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business rule errors are rewrapped with the same message; others propagate
                // unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
