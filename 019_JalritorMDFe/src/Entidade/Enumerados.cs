using System.ComponentModel;

namespace Jalritor.MDF_e.Entidade
{
    /// <summary>
    /// File name suffixes of the saved XML (key + description + ".xml").
    /// </summary>
    public enum Tipo_Prefixo_Arquivo_MDFE
    {
        [Description("-env")]
        env_,
        [Description("-can")]
        can_,
        [Description("-can-ret")]
        can_ret_,
        [Description("-enc")]
        enc_,
        [Description("-enc-ret")]
        enc_ret_,
        [Description("-procMDFe")]
        dist_
    }

    /// <summary>Values of MDFe.Situacao.</summary>
    public enum Tipo_Situacao_MDFe
    {
        Processado = 1,
        Autorizado = 2,
        Rejeitado = 3
    }

    /// <summary>Codes of MDFe.Ide_TipoEmissao (tpEmis).</summary>
    public static class TipoEmissao
    {
        public const int NORMAL = 1;
        public const int CONTINGENCIA_OFF_LINE = 2;
    }
}
