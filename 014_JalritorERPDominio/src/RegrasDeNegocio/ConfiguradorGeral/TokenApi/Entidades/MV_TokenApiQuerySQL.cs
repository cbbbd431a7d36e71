/*
 * List row for token SQL queries; Tipo stays internal and reaches callers only as the text that
 * TipoDescricao computes on each read.
 */
using System.Security.Cryptography;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi.Entidades
{
    public class MV_TokenApiQuerySQL
    {

        public int Cod { get; set; }
        public string Descricao { get; set; }
        internal TipoTokenAPIQuerySQL Tipo { get; set; }
        public string TipoDescricao => Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(Tipo, true);
    }
}
