/*
 * Carries only an invoice item code, CodNotasItens.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView
{
    public class MV_NotasItensPeriodo
    {
        public int CodNotasItens { get; set; }
    }
}
