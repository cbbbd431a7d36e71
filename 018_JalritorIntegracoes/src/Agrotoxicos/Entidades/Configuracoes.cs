namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    /// <summary>
    /// Classe de configurações para integração
    /// </summary>
    public class Configuracoes
    {
        #region Propriedades
        /// <summary>
        /// Tipo da integração de ambiente do RenasemOnline Agrotoxicos (SIGA, SISDEV, SIGEN, SIDAGO)
        /// </summary>
        public Enumerados.TipoIntegracao TipoIntegracao { get; set; }
        /// <summary>
        /// (Produção (1) ou Homologação (2)) (SIGA, SIDAGO, LMS, SISDEV, SIGEN)
        /// </summary>
        public byte TipoAmbiente { get; set; }
        /// <summary>
        /// Token para integração pelo Técnico (responsável técnico receituário)
        /// </summary>
        public string TokenTecnico { get; set; }
        /// <summary>
        /// Token para integração pela empresa (responsável legal do receituário)
        /// </summary>
        public string TokenResponvelLegal { get; set; }
        #endregion
    }
}
