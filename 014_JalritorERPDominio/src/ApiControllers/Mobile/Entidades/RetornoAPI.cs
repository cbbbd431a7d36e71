/*
 * Pairs a mobile-side code with the ERP code it maps to, and wraps any result object together with
 * error, reason and description texts.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class RetornoAPI
    {
        public int CodMobile { get; set; }
        public int CodErp { get; set; }
    }

    public class RetornoAPIObject
    {
        public object Retorno { get; set; }
        public string Erro { get; set; }
        public string Motivo { get; set; }
        public string Descricao { get; set; }
    }
}
