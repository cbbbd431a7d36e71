/*
 * Quantity for one note item, keyed by CodNotasItens.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923.ModelView
{
    public class MV_NotasItensVendas
    {
        public int CodNotasItens { get; set; }
        public decimal Quantidade { get; set; }
    }
}
