/*
 * Creates a new TAB_FuncionariosGerentesAuxiliares from an MV_GerentesAuxiliares by copying only
 * the two employee codes. It validates the entity with TipoDeValidacao.Gravar against the context
 * and adds it. When persisteEntidade is false, the row stays pending as Added until a caller
 * sharing the context runs SaveChanges, so several rows can be committed together. This method
 * only inserts; the input's Cod and Descricao are not used.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.GerentesAuxiliares
{
    public class GravarGerentesAuxiliares
    {
        private DataBaseEntities _db;

        public GravarGerentesAuxiliares(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public TAB_FuncionariosGerentesAuxiliares Gravar(MV_GerentesAuxiliares gerentesAuxiliares, bool persisteEntidade)
        {
            TAB_FuncionariosGerentesAuxiliares funcionariosGerentesAuxiliares = new TAB_FuncionariosGerentesAuxiliares();

            try
            {
                funcionariosGerentesAuxiliares.CodFuncionarios = gerentesAuxiliares.CodFuncionarios;
                funcionariosGerentesAuxiliares.CodFuncionariosGerentesAuxiliares = gerentesAuxiliares.CodFuncionariosGerentesAuxiliares;

                // Validation runs before Add, so a rejected entity never enters the change
                // tracker.
                funcionariosGerentesAuxiliares.Validar(TipoDeValidacao.Gravar, _db);

                _db.TAB_FuncionariosGerentesAuxiliares.Add(funcionariosGerentesAuxiliares);

                if (persisteEntidade == true)
                    _db.SaveChanges();

                return funcionariosGerentesAuxiliares;
            }
            catch (RegraDeNegocioException ex)
            {
                // The error is rethrown with the same message and the original as inner exception.
                // Exceptions of other types pass through untouched.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
