/*
 * Holds one history entry: an activity text and its date-time kept as a string.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos.Entidades
{
    public class MV_DocumentoHistorico
    {
        public string Atividade { get; set; }
        public string DataHora { get; set; }
    }
}
