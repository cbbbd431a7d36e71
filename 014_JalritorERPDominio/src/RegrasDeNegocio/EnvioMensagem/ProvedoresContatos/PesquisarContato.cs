/*
 * Finds a stored contact by exact phone-number match and returns the first row, or null when there
 * is none. A number with the 55 prefix and the same number without it are different keys.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ProvedoresContatos
{
    public class PesquisarContato
    {
        private readonly DataBaseEntities _db;

        public PesquisarContato(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        public TAB_ProvedoresContatos Pesquisar(string numero)
        {
            var query = _db.TAB_ProvedoresContatos.AsQueryable().Where(ct => ct.Numero == numero);
            return query.FirstOrDefault();
        }
    }
}
