/*
 * Creates a link between an ICMS rule and a company from a view model. The new row is validated
 * for inclusion before it is added to the context, and it is saved only when asked.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas
{
    public class GravarRegrasICMSEmpresas
    {
        DataBaseEntities _db;

        public GravarRegrasICMSEmpresas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasICMSEmpresas Gravar(MV_EmpresasRegrasICMS mvRegrasICMSEmpresas, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasICMSEmpresas regraICMSEmpresa = new TAB_RegrasICMSEmpresas();

                TipoDeValidacao validacao = TipoDeValidacao.INCLUIR;

                // The rule object takes precedence over CodRegrasICMS. Linking through it lets the
                // new row attach to a rule that is not yet saved and so has no key, and both are
                // then inserted on the next SaveChanges.
                if (mvRegrasICMSEmpresas.TAB_RegrasICMS != null)
                    regraICMSEmpresa.TAB_RegrasICMS = mvRegrasICMSEmpresas.TAB_RegrasICMS;
                else
                    regraICMSEmpresa.CodRegrasICMS = mvRegrasICMSEmpresas.CodRegrasICMS;

                regraICMSEmpresa.CodEmpresas = mvRegrasICMSEmpresas.CodEmpresas;

                regraICMSEmpresa.Validar(validacao, _db);

                _db.TAB_RegrasICMSEmpresas.Add(regraICMSEmpresa);

                if (persisteEntidade)
                    _db.SaveChanges();

                return regraICMSEmpresa;
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule failures are rethrown as a new RegraDeNegocioException that keeps
                // the message and holds the original as its inner exception. Other exceptions pass
                // through unwrapped.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
