/*
 * Payment method option with a nullable code and its description.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades
{
    public class MV_FormaPagamento
    {
        public int? Cod { get; set; }
        public string Descricao { get; set; }
    }
}
