/*
 * Deletes fiscal adjustment code entries of ICMS rules through one shared context, either one by
 * key or all entries of a rule. Each removal is validated for deletion first, and persisteEntidade
 * false leaves SaveChanges to the caller.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal
{
    public class ExcluirRegrasICMSCodigoAjusteFiscal
    {
        private DataBaseEntities _db;
        /// <summary>
        /// A passed context lets the deletion join a caller's unit of work; without one, a new
        /// context is created.
        /// </summary>
        public ExcluirRegrasICMSCodigoAjusteFiscal(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public void Excluir(int cod, bool persisteEntidade = true)
        {
            TAB_RegrasICMSCodigoAjusteFiscal regrasICMSCodigoAjusteFiscal = _db.TAB_RegrasICMSCodigoAjusteFiscal.Find(cod);

            // An unknown key raises a business-rule exception instead of doing nothing.
            if (regrasICMSCodigoAjusteFiscal == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Não foi possível remover, código de ajuste fiscal da regra ICMS não encontrada");

            regrasICMSCodigoAjusteFiscal.Validar(Util.TipoDeValidacao.Exclusao, _db);

            _db.TAB_RegrasICMSCodigoAjusteFiscal.Remove(regrasICMSCodigoAjusteFiscal);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void ExcluirTodos(int codRegrasICMS, bool persisteEntidade = true)
        {
            var lista = new ConsultarRegrasICMSCodigoAjusteFiscal(_db)
                                .CarregarDadosCodigoAjusteFiscalRegras(codRegrasICMS)
                                .ToList();

            foreach (var item in lista)
            {
                // Passing false defers saving, so all removals commit together in the one
                // SaveChanges below; a rule with no entries removes nothing.
                Excluir(item.Cod, false);
            }
            
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
