/*
 * Carries one client's application location between screens and rules, with coordinates kept as
 * strings and optional integration data; TipoIntegracaoDescricao is recomputed from TipoIntegracao
 * through EnumHelper on every read.
 */
using Evvavex.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao.Entidades
{
    public class MV_LocaisAplicacao
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodClientes { get; set; }
        public int? CodClientesInscricoes { get; set; }
        /// <summary>
        /// Gravar does not copy this value to the table row; only CodClientesInscricoes is stored.
        /// </summary>
        public string Inscricao { get; set; }
        public string Latitude { get; set; }
        public string Longitude { get; set; }
        public TipoIntegracao? TipoIntegracao { get; set; }
        public string TipoIntegracaoDescricao => EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracao, true);
        public int? CodigoIntegracao { get; set; }
        public string DescricaoIntegracao { get; set; }
        public bool Ativo { get; set; }
    }
}
