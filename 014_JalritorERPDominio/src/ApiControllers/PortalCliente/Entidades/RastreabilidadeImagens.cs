/*
 * Carries one image file reference with its caption, optional links to a field inscription or a
 * visit record, and an optional registration date.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    public class RastreabilidadeImagens
    {
        public string Arquivo { get; set; }
        public string Legenda { get; set; }
        public int? CodInscricoesCampos { get; set; }
        public int? CodLaudosVisitas { get; set; }
        public System.DateTime? DataRegistro { get; set; }
    }
}
