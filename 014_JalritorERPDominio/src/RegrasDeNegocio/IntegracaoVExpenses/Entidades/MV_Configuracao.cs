/*
 * Nullable settings for client, document type and due days, so an unset value stays distinct from
 * zero.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades
{
    public class MV_Configuracao
    {
        public int? CodClientesFinanceiro { get; set; }        
        public int? CodFinanceiroTipoDocumento { get; set; }  
        public int? DiasVencimento { get; set; }        
    }
}
