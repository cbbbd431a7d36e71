/*
 * Deletes one freight configuration by key after it passes the entity's delete validation.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes
{
    public class ExcluirConfiguradorFrete
    {
        private DataBaseEntities _db;

        public ExcluirConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this._db = db;
            }
            else
            {
                this._db = new DataBaseEntities();
            }
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            var configuradorFrete = _db.TAB_ConfiguradorFrete.Find(cod);

            if (configuradorFrete == null)
                throw new RegraDeNegocioException("Configuração de frete não encontrada.");

            // Validation runs before Remove, so if it throws the row stays in the context
            // untouched.
            configuradorFrete.Validar(Jalritor.Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_ConfiguradorFrete.Remove(configuradorFrete);

            // With persisteEntidade false the removal stays pending in the given context, letting
            // a caller batch it with other changes and save once.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
