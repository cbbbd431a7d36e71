/*
 * Returns a deferred query of one employee's GerentesAuxiliares rows. Each row takes its Descricao
 * through the TAB_Funcionarios_GerentesAuxiliares navigation, and rows are sorted alphabetically
 * by that description. The caller runs the query by enumerating it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.GerentesAuxiliares
{
    public class ConsultaGerentesAuxiliares
    {

        private DataBaseEntities _db;

        public ConsultaGerentesAuxiliares(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_GerentesAuxiliares> CarregarDados(int codFuncionarios)
        {
            try
            {
                // Because the navigation is read inside the projection, it becomes part of the
                // single SQL query and is not loaded lazily per row.
                var dados = this._db.TAB_FuncionariosGerentesAuxiliares.Where(ger => ger.CodFuncionarios == codFuncionarios).Select(ger => new MV_GerentesAuxiliares
                {
                    Cod = ger.Cod,
                    CodFuncionarios = ger.CodFuncionarios,
                    CodFuncionariosGerentesAuxiliares = ger.CodFuncionariosGerentesAuxiliares,
                    Descricao = ger.TAB_Funcionarios_GerentesAuxiliares.Descricao
                }).OrderBy(x => x.Descricao);

                return dados;
            }
            catch (RegraDeNegocioException)
            {
                throw;
            }
        }
    }
}
