namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Interstate ICMS rates per destination state; an empty EstadoOrigem serves every origin and,
    // for the company's own state, holds its internal rate.
    public partial class TAB_ICMFora
    {
        public string Estado { get; set; }
        public string EstadoOrigem { get; set; }
        /// <summary>1 South/Southeast, 2 North/Northeast.</summary>
        public byte? Regiao { get; set; }
        public bool? ConveniadoSubstituicaoTributaria { get; set; }
    }
}
