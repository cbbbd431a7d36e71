/*
 * Groups three image rewriters for one record behind a single object. One handles base64, one
 * turns stored-file links into absolute URLs, and one saves images and writes relative links. Each
 * subclass fixes the origin and supplies the folder through DefinirPath. The constructor calls it
 * once and hands the result to the rewriters.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using Evvavex.Util;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos.AjustaImagens
{
    public abstract class AjustaImagens
    {
        private readonly DataBaseEntities _db;
        private readonly int _cod;
        private readonly OrigemAnexo _origemAnexo;
        private string _path;

        private readonly AjustaAnexoBase64 _ajustaAnexoBase64;
        private readonly AjustaAnexoUrl _ajustaAnexoUrl;
        private readonly GravaAjustaAnexoApi _gravarAjustarAnexoApi;

        /// <summary>
        /// The base constructor calls this before any subclass constructor body runs, so overrides
        /// should rely only on their arguments.
        /// </summary>
        protected abstract string DefinirPath(int cod, int codigoCliente);

        public AjustaImagens(int cod, OrigemAnexo origemAnexo, DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _cod = cod;
            // This must come before the rewriters below, which receive _path as it is set here.
            // The client code comes from the session of the given or newly created context.
            _path = DefinirPath(cod, _db.SessionUser.CodigoCliente);
            _origemAnexo = origemAnexo;

            _ajustaAnexoBase64 = new AjustaAnexoBase64();
            // Gets the same context, so both read one session user.
            _ajustaAnexoUrl = new AjustaAnexoUrl(_origemAnexo, _path, _cod, _db);
            _gravarAjustarAnexoApi = new GravaAjustaAnexoApi(_origemAnexo, _path, _cod);
        }

        public string AjustarImagensBase64(string html)
        {
            return _ajustaAnexoBase64.Ajustar(html);
        }

        public string AjustarImagensUrl(string html)
        {
            return _ajustaAnexoUrl.Ajustar(html);
        }

        public string GravaAjustaImagens(string html)
        {
            return _gravarAjustarAnexoApi.GravarAjustar(html);
        }
    }
}

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos.AjustaImagens
{
    /// <summary>
    /// Activity text images, stored in the client's activity-image folder for the given code.
    /// </summary>
    public class AjustaImagensAtividades : AjustaImagens
    {
        public AjustaImagensAtividades(int cod, DataBaseEntities db = null) : base(cod, OrigemAnexo.Atividades_Texto, db)
        {
        }

        protected override string DefinirPath(int cod, int codigoCliente)
        {
            PathCliente pathCliente = new PathCliente(codigoCliente);
            return pathCliente.CRMAtividadesImagens(cod);
        }
    }
}

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos.AjustaImagens
{
    /// <summary>
    /// Library text images. The class is internal, so only this assembly can create it.
    /// </summary>
    internal class AjustaImagensBiblioteca : AjustaImagens
    {
        public AjustaImagensBiblioteca(int cod, DataBaseEntities db = null) : base(cod, OrigemAnexo.Biblioteca_Texto, db)
        {
        }

        protected override string DefinirPath(int cod, int codigoCliente)
        {
            PathCliente pathCliente = new PathCliente(codigoCliente);
            return pathCliente.CRMBibliotecaImagens(cod);
        }
    }

}
