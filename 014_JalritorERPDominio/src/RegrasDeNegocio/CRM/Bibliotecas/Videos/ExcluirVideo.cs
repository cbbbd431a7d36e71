/*
 * Clears the stored video or its cover from a library entry by nulling the related columns and
 * saving at once. Each method loads the entry by key and does nothing when it is not found.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Videos
{
    public class ExcluirVideo
    {
        private readonly DataBaseEntities _db;

        public ExcluirVideo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codBibliotecaConteudo)
        {
            var bibliotecaConteudo = _db.crm_TAB_BibliotecaConteudo.Find(codBibliotecaConteudo);

            if (bibliotecaConteudo != null)
            {
                bibliotecaConteudo.TempoTotalVideo = null;
                bibliotecaConteudo.UrlVideoDropbox = null;
                bibliotecaConteudo.CaminhoVideoDropbox = null;

                // Marking each property modified makes SaveChanges write the nulls to these
                // columns.
                _db.Entry(bibliotecaConteudo).Property(x => x.TempoTotalVideo).IsModified = true;
                _db.Entry(bibliotecaConteudo).Property(x => x.UrlVideoDropbox).IsModified = true;
                _db.Entry(bibliotecaConteudo).Property(x => x.CaminhoVideoDropbox).IsModified = true;

                _db.SaveChanges();
            }
        }

        public void ExcluirCapa(int codBibliotecaConteudo)
        {
            // Only the cover columns are cleared; the video link, path and duration are kept, just
            // as Excluir leaves the cover alone.
            var bibliotecaConteudo = _db.crm_TAB_BibliotecaConteudo.Find(codBibliotecaConteudo);

            if (bibliotecaConteudo != null)
            {
                bibliotecaConteudo.UrlCapaVideoDropbox = null;
                bibliotecaConteudo.CaminhoCapaVideoDropbox = null;

                _db.Entry(bibliotecaConteudo).Property(x => x.UrlCapaVideoDropbox).IsModified = true;
                _db.Entry(bibliotecaConteudo).Property(x => x.CaminhoCapaVideoDropbox).IsModified = true;

                _db.SaveChanges();
            }
        }
    }
}
