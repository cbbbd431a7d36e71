/*
 * Plain data object carrying filter values as public settable properties, with no logic or
 * validation of its own.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cidades.Entidades
{
    public class MV_FiltrosRegrasICMS
    {
        /// <summary>
        /// Strings start null and ints zero until set, so an unset int filter looks the same as an
        /// explicit zero.
        /// </summary>
        public string CFOP { get; set; }
        public int CodClientes { get; set; }
        public int CodInscricaoEstadual { get; set; }
        public int CodTipoPessoa { get; set; }
        public int CodRegime { get; set; }
        public int CodTipoAtividade { get; set; }
        public string UF { get; set; }
        public int CodProdutos { get; set; }
        public string NCM { get; set; }
        public int CodSituacao { get; set; }
    }
}
