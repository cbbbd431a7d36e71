/*
 * Holds a database context, taken from the caller or newly created when none is given; the class
 * declares no other members.
 */
using System.Data.Entity;
using Jalritor.Integracoes.ECommerces;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios
{
    public class AssociarAnuncio
    {
        private DataBaseEntities _db;
        public AssociarAnuncio(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
