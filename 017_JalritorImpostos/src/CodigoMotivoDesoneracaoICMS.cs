/*
 * Lists ICMS desoneração reasons with explicit values 1 to 11 and no gaps. Nenhum, at 0 with an
 * empty label, is the default for unset fields.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum CodigoMotivoDesoneracaoICMS {
        [Description("")]
        Nenhum = 0,
        [Description("Táxi")]
        Taxi = 1,
        [Description("Deficiente Físico")]
        DeficienteFisico = 2,
        [Description("Produtor Agropecuário")]
        ProdutoAgropecuario = 3,
        [Description("Frotista/Locadora")]
        Frotista_Locadora = 4,
        /// <summary>
        /// Some member names contain accented letters, which C# accepts; renaming any member
        /// changes every reference to it by name.
        /// </summary>
        [Description("Diplomático/Consular")]
        Diplomático_Consular = 5,
        [Description("Utilitários e Motocicletas da Amazônia e Áreas de Livre Comércio (Res. 714/88 e 790/94)")]
        Utilitarios_e_Motocicletas_da_Amazonia_e_Areas_de_Livre_Comercio = 6,
        [Description("SUFRAMA")]
        SUFRAMA = 7,
        [Description("Venda a Órgãos Públicos")]
        Venda_a_Orgaos_Publicos = 8,
        [Description("Outros")]
        Outros = 9,
        [Description("Deficiente Condutor")]
        DeficienteCondutor = 10,
        [Description("Deficiente Não Condutor")]
        Deficiente_não_Condutor = 11,
    }
}
