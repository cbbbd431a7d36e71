/*
 * Locates a stored attachment on disk from a record code, an origin and a file name, then reads it
 * whole or opens it as a stream.
 */
using System.IO;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos
{

    public class BuscarAnexos
    {

        private readonly int _cod;
        private readonly OrigemAnexo _origem;

        public BuscarAnexos(int cod, OrigemAnexo origem)
        {
            _cod = cod;
            _origem = origem;
        }

        public FileStream BuscarStream(string nomeImagem)
        {

            var path = MontaCaminhoAnexo(nomeImagem);

            // Opens the file for asynchronous reads with a 4096-byte buffer and shared read
            // access. The caller owns the stream and must dispose it.
            return new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read, 4096, true);

        }

        public byte[] Buscar(string nomeImagem)
        {

            var path = MontaCaminhoAnexo(nomeImagem);

            return File.ReadAllBytes(path);
        }

        public string MontaCaminhoAnexo(string nomeImagem)
        {

            // The client code comes from the first row of this connection's DataBase set, and
            // First throws if that set is empty.
            Conn conn = new Conn(true, true);

            PathCliente pathCliente = new PathCliente(conn.connection.DataBase.First().CodigoCliente);

            string path = string.Empty;

            // Any origin other than these three leaves path empty before MapPath is called.
            switch (_origem)
            {
                case OrigemAnexo.Atividades_Texto:
                    path = pathCliente.CRMAtividadesImagens(_cod);
                    break;
                case OrigemAnexo.Biblioteca_Texto:
                    path = pathCliente.CRMBibliotecaImagens(_cod);
                    break;
                case OrigemAnexo.Biblioteca_Anexo:
                    path = pathCliente.CRMBibliotecaAnexos(_cod);
                    break;
            }

            // MapPath needs a current request; it turns the virtual folder into a physical one.
            path = HttpContext.Current.Server.MapPath(path);

            return Path.Combine(path, nomeImagem);
        }
    }
}
