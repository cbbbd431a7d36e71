namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades
{
    /// <summary>
    /// A month of the book (record Q200): its receipts, its payments and the balance at its end.
    /// </summary>
    public class ResumoMensalDemonstrativoResultadoAtividadeRural
    {
        /// <summary>
        /// MM/yyyy.
        /// </summary>
        public string Mes { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
        public decimal SaldoFinal { get; set; }
    }
}
