/*
 * Describes ICMS rates between an origin and a destination state, both held as strings. The rates
 * are split by person type, an internal rate, and imported goods for contributors and
 * non-contributors.
 */
using System.ComponentModel;

namespace Jalritor.Impostos.Cadastros {
    public class RegraICMSInterestadual {
        public string EstadoOrigem { get; set; }
        public string EstadoDestino { get; set; }
        public RegiaoICMSInterestadual Regiao { get; set; }
        public decimal AliquotaICMSPessoaFisica { get; set; }
        public decimal AliquotaICMSPessoaJuridica { get; set; }
        public decimal AliquotaICMSInterna { get; set; }
        public decimal AliquotaICMSDiferenciadaImportacaoContribuinte { get; set; }
        public decimal AliquotaICMSDiferenciadaImportadaoNaoContribuinte { get; set; }
        public bool ConveniadoSubstituicaoTributaria { get; set; }
    }
}

namespace Jalritor.Impostos{
    /// <summary>
    /// R1 is 1 and R2 is 2 here, while Regiao has R1 at 2 and R2 at 3, so the two enums do not
    /// convert by number.
    /// </summary>
    public enum RegiaoICMSInterestadual {
        [Description("Sul/Sudeste")]
        R1 = 1,
        [Description("Norte/Nordeste")]
        R2 = 2,
    }
}
