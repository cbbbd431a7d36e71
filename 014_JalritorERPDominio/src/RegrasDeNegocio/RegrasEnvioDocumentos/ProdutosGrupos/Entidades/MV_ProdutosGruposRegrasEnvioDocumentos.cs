/*
 * Carries one product-group link of a document-sending rule: the link code, the rule and group
 * codes, and the group's description.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos.Entidades
{
    public class MV_ProdutosGruposRegrasEnvioDocumentos
    {
        public int Cod { get; set; }

        public int CodRegrasEnvioDocumentos { get; set; }

        public int CodProdutosGrupos { get; set; }

        public string Descricao { get; set; }

        /// <summary>
        /// When this is set, the save class links to this parent entity instead of using
        /// CodRegrasEnvioDocumentos.
        /// </summary>
        internal TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
