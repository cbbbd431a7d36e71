/*
 * Quantity bought for a sales note item in a given year and month.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923.ModelView
{
    public class MV_NotasItensCompras
    {
        public int CodNotasItensVenda { get; set; }
        public decimal Quantidade { get; set; }
        public int Ano { get; set; }
        public int Mes { get; set; }

        public string AnoMes
        {
            get
            {
                // Mes is padded to two digits, but Ano is not. For example, Ano 12 with Mes 7
                // gives "1207".
                return Ano.ToString() + Mes.ToString("00");
            }
        }
    }
}
