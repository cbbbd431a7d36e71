/*
 * Stores a video, or its cover image, on a library entry: the link, the file path and, for the
 * video, its total duration. Each method loads the entry by key, sets the columns, flags them as
 * modified and saves at once; an unknown key is skipped.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Videos
{
    public class GravarVideo
    {
        private readonly DataBaseEntities _db;

        public GravarVideo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(int codBibliotecaConteudo, string linkVideo, int tempoTotalVideo, string caminhoArquivoDropbox)
        {
            var bibliotecaConteudo = _db.crm_TAB_BibliotecaConteudo.Find(codBibliotecaConteudo);

            // No exception is raised for a missing entry, so callers cannot tell from this method
            // whether anything was saved.
            if(bibliotecaConteudo != null)
            {
                bibliotecaConteudo.TempoTotalVideo = tempoTotalVideo;
                bibliotecaConteudo.UrlVideoDropbox = linkVideo;
                bibliotecaConteudo.CaminhoVideoDropbox = caminhoArquivoDropbox;

                _db.Entry(bibliotecaConteudo).Property(x => x.TempoTotalVideo).IsModified = true;
                _db.Entry(bibliotecaConteudo).Property(x => x.UrlVideoDropbox).IsModified = true;
                _db.Entry(bibliotecaConteudo).Property(x => x.CaminhoVideoDropbox).IsModified = true;

                _db.SaveChanges();
            }
        }

        /// <summary>
        /// Updates only the cover columns, which ExcluirVideo.ExcluirCapa clears.
        /// </summary>
        public void GravarCapaVideo(int codBibliotecaConteudo, string linkCapaVideo, string caminhoArquivoDropbox)
        {
            var bibliotecaConteudo = _db.crm_TAB_BibliotecaConteudo.Find(codBibliotecaConteudo);

            if (bibliotecaConteudo != null)
            {
                bibliotecaConteudo.UrlCapaVideoDropbox = linkCapaVideo;
                bibliotecaConteudo.CaminhoCapaVideoDropbox = caminhoArquivoDropbox;

                _db.Entry(bibliotecaConteudo).Property(x => x.UrlCapaVideoDropbox).IsModified = true;
                _db.Entry(bibliotecaConteudo).Property(x => x.CaminhoCapaVideoDropbox).IsModified = true;

                _db.SaveChanges();
            }
        }
    }
}
