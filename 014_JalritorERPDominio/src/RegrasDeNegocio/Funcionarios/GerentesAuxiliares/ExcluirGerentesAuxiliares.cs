/*
 * Removes one TAB_FuncionariosGerentesAuxiliares row by key and commits immediately. A missing row
 * raises RegraDeNegocioException with a message for the user.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.GerentesAuxiliares
{
    public class ExcluirGerentesAuxiliares
    {

        private DataBaseEntities _db;

        public ExcluirGerentesAuxiliares(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Find searches by primary key, so the argument must be the row's key, not an employee
        /// code.
        /// </summary>
        public void Excluir(int codFuncionariosGerentesAuxiliares)
        {
            var funcionariosGerentesAuxiliares = _db.TAB_FuncionariosGerentesAuxiliares.Find(codFuncionariosGerentesAuxiliares);
            if (funcionariosGerentesAuxiliares == null)
                throw new RegraDeNegocioException("Gerente Auxiliar não encontrado.");

            _db.TAB_FuncionariosGerentesAuxiliares.Remove(funcionariosGerentesAuxiliares);
            _db.SaveChanges();
        }
    }
}
