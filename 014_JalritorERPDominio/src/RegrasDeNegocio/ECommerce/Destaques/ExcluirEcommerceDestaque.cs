/*
 * Deletes one TAB_EcommerceDestaques row by its key, and throws RegraDeNegocioException when no
 * row has that key.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques
{
    public class ExcluirEcommerceDestaque
    {

        public DataBaseEntities _db;

        public ExcluirEcommerceDestaque(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int Cod, bool persiste)
        {
            var itemapagar = _db.TAB_EcommerceDestaques.Find(Cod);
            if (itemapagar == null)
            {
                throw new RegraDeNegocioException("Não foram encotrados dados a serem excluidos.");
            }
            _db.TAB_EcommerceDestaques.Remove(itemapagar);
            // With persiste false the removal stays pending in _db and reaches the database only
            // when SaveChanges is later called on the same context.
            if (persiste)
                _db.SaveChanges();
        }

    }
}
