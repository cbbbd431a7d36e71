/*
 * Plain holder of two strings, Path and Nome, both null until they are assigned.
 */
using System.IO;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.Entidades
{
    public class ArquivoDime
    {
        public ArquivoDime()
        {

        }

        public string Path { get; set; }

        public string Nome { get; set; }
    }
}
