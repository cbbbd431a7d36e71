
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades
{
    /// <summary>
    /// Origem do PIS Cofins
    /// </summary>
    public enum OrigemPisCofins
    {
        /// <summary>
        /// The place the PIS/COFINS setting was taken from: the rule, the operation nature record
        /// or the product record.
        /// </summary>
        RegraPISCOFINS = 1,
        CadastroNatureza = 2,
        CadastroProduto = 3,
    }
}
