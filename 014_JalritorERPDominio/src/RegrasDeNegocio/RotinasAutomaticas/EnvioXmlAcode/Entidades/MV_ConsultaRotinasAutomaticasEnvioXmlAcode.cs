/*
 * List row with just the key and description of an XML-sending routine.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode.Entidades
{
    public class MV_ConsultaRotinasAutomaticasEnvioXmlAcode
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
