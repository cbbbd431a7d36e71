/*
 * Carries one operation-nature link of a document-sending rule: the link code, the rule and nature
 * codes, and the nature's description.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades
{
    public class MV_NaturezasOperacaoRegrasEnvioDocumentos
    {
        public int Cod { get; set; }

        public int CodRegrasEnvioDocumentos { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public string Descricao { get; set; }

        /// <summary>
        /// When this is set, the save class attaches the link to this parent entity instead of
        /// copying CodRegrasEnvioDocumentos.
        /// </summary>
        internal TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
