/*
 * Wraps a single Destinatarios string in an object.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Entidades
{
    public class MV_Destinatarios
    {
        public string Destinatarios { get; set; }
    }
}
