namespace Jalritor.TEF.Entidades
{
    /// <summary>
    /// Data for a cancel request. Data and Hora are sent after stripping every non-digit, as fields
    /// 022-000 and 023-000.
    /// </summary>
    public class Cancelamento
    {
        public decimal Valor { get; set; }
        public string NSUCartao { get; set; }
        /// <summary>
        /// Data no formato ddmmaaaa
        /// </summary>
        public string Data { get; set; }
        /// <summary>
        /// Hora no formato HHmmss
        /// </summary>
        public string Hora { get; set; }
        public string RedeAdquirente { get; set; }
    }
}
