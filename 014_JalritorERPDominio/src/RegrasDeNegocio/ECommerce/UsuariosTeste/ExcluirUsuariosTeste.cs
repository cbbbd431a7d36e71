/*
 * Deletes one e-commerce test user by key, throwing a RegraDeNegocioException when it does not
 * exist and running exclusion validation before the removal.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste
{
    public class ExcluirUsuariosTeste
    {
        private DataBaseEntities _db;

        public ExcluirUsuariosTeste(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codUsuariosTeste)
        {
            TAB_ECommerceUsuariosTeste tabUsuariosTeste = _db.TAB_ECommerceUsuariosTeste.Find(codUsuariosTeste);

            if (tabUsuariosTeste == null)
                throw new RegraDeNegocioException("Usuário de teste não encontrado para ser excluído.");

            tabUsuariosTeste.Validar(TipoDeValidacao.Exclusao, _db);

            _db.TAB_ECommerceUsuariosTeste.Remove(tabUsuariosTeste);
            // This method has no persisteEntidade switch and always saves at once. On a context
            // shared with other operations it also commits whatever else is pending there.
            _db.SaveChanges();
        }
    }
}
