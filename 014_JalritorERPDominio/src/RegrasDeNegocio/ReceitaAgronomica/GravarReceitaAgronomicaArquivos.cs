/*
 * Stores a file for an agronomic prescription as a new row. Gravar only inserts, never updates,
 * and commits at once, so each call adds another row even for the same CodReceitaAgronomica.
 */
using Repositorio = Jalritor.ERP.Dominio.Repositorio;
using RepositorioAgrotox = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ReceitaAgronomica.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ReceitaAgronomica
{
    public class GravarReceitaAgronomicaArquivos
    {
        private Repositorio.DataBaseEntities _db;
        /// <summary>
        /// Without an argument a private context is created; with a shared one, the SaveChanges
        /// below also commits the caller's pending changes.
        /// </summary>
        public GravarReceitaAgronomicaArquivos(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public RepositorioAgrotox.agrotoxico_TAB_ReceitaAgronomicaArquivos Gravar(RegrasDeNegocio.ReceitaAgronomica.Entidades.MV_Arquivos mvArquivos)
        {
            try
            {
                var arquivo = new RepositorioAgrotox.agrotoxico_TAB_ReceitaAgronomicaArquivos();

                arquivo.CodReceitaAgronomica = mvArquivos.CodReceitaAgronomica;
                arquivo.Arquivo = mvArquivos.Arquivo;

                _db.agrotoxico_TAB_ReceitaAgronomicaArquivos.Add(arquivo);
                _db.SaveChanges();

                return arquivo;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }

        }
    }
}
