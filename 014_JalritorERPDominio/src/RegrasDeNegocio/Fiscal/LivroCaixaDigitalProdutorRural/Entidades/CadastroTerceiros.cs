namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades
{
    /// <summary>
    /// A third party sharing a rural property (record 0045): a participant of the company.
    /// </summary>
    public class CadastroTerceiros
    {
        public int CodigoImovel { get; set; }
        public string Documento { get; set; }
        public string Nome { get; set; }
        public decimal? PercentualParticipacao { get; set; }
    }
}
