/*
 * Deletes one link between a price-table assignment rule and a client category through an Entity
 * Framework context. The row is looked up by key, passed to its Validar call for deletion, and
 * then marked as removed.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente
{
    public class ExcluirRegrasAtribuicaoTabelasPrecoCategoriaCliente
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in lets this deletion share it with other operations, so one
        /// SaveChanges commits them all. With none, a private context is created.
        /// </summary>
        public ExcluirRegrasAtribuicaoTabelasPrecoCategoriaCliente(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }


        public void Excluir(int codRegrasCategoriaCliente, bool persisteEntidade = true)
        {
            TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente regrasAtribuicaoTabelasPrecoCategoriaCliente = _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente.Find(codRegrasCategoriaCliente);

            // Find returns null when no row has this key, and that is turned into a business-rule
            // error.
            if (regrasAtribuicaoTabelasPrecoCategoriaCliente == null)
                throw new RegraDeNegocioException("Não foi possível remover, Categoria não encontrada.");

            regrasAtribuicaoTabelasPrecoCategoriaCliente.Validar(TipoDeValidacao.Deletar, _db);

            _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente.Remove(regrasAtribuicaoTabelasPrecoCategoriaCliente);

            // With false the removal stays pending in the context until the caller saves it.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
