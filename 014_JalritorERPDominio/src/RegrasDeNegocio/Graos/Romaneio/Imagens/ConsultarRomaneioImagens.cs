/*
 * Reads one image file of a romaneio from disk. The folder comes from PathCliente for the session
 * user's client and romaneio code and is mapped to a physical path by the server. A missing file
 * yields an empty array instead of an error.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.IO;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Imagens
{
    public class ConsultarRomaneioImagens
    {
        private readonly DataBaseEntities _db;
		
        public ConsultarRomaneioImagens(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        private byte[] BuscarImagens(string nomeArquivo, int codRomaneio)
        {
            var pathRomaneio = new PathCliente(_db.SessionUser.CodigoCliente).RomaneiosFolder(codRomaneio);
            var pathFoto = Path.Combine(_db.Context.Server.MapPath(pathRomaneio), nomeArquivo);
            if (File.Exists(pathFoto))
                return File.ReadAllBytes(pathFoto);

            return new byte[0];
        }
    }
}
