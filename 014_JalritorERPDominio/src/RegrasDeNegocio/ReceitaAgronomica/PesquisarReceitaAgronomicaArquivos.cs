/*
 * Looks up a file stored for an agronomic prescription.
 */
using Repositorio = Jalritor.ERP.Dominio.Repositorio;
using RepositorioAgrotox = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;

using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ReceitaAgronomica
{
    public class PesquisarReceitaAgronomicaArquivos
    {
        private Repositorio.DataBaseEntities _db;
        public PesquisarReceitaAgronomicaArquivos(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new Repositorio.DataBaseEntities();
            }
        }

        public RepositorioAgrotox.agrotoxico_TAB_ReceitaAgronomicaArquivos Pesquisar(int codReceitaAgronomica)
        {
            // Returns the first matching row, or null when none exists; with several rows for one
            // prescription no ordering is applied, so the query does not fix which one comes back.
            return _db.agrotoxico_TAB_ReceitaAgronomicaArquivos.Where(x => x.CodReceitaAgronomica == codReceitaAgronomica).FirstOrDefault();
        }
    }
}
