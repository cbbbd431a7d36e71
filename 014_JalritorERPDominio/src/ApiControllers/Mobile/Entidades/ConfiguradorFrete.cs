namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A freight band of the settings (TAB_ConfiguradorFrete) as the mobile app reads it: the
    /// freight charged on a sale whose total falls between the two values.
    /// </summary>
    public class ConfiguradorFrete
    {
        public int Cod { get; set; }
        public decimal IntervaloInicialValor { get; set; }
        public decimal IntervaloFinalValor { get; set; }
        public decimal ValorFrete { get; set; }
        public int CodEmpresa { get; set; }
    }
}
