/*
 * Deletes one e-commerce category by code through an Entity Framework context, running the delete
 * validation first and saving only when asked.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias
{
    using Repositorio;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens.Exception;

    public class ExcluirCategorias
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Uses the caller's context when one is given, otherwise creates its own.
        /// </summary>
        public ExcluirCategorias(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            var eCategoria = _db.TAB_EcommerceCategorias.Find(cod);

            if (eCategoria == null)
                throw new RegraDeNegocioException("Categoria de E-Commerce não foi encontrada para realizar a exclusão.");

            eCategoria.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_EcommerceCategorias.Remove(eCategoria);

            // With false, the removal stays pending in the context until the caller calls
            // SaveChanges.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
