using System.ComponentModel;

namespace Jalritor.Util
{
    /// <summary>
    /// Values run 1 to 5 and then jump to 9. Casting 0 or 6 to 8 yields an unnamed value that
    /// Enum.IsDefined rejects. default(ModalidadeDeFrete) is 0, which is not a member.
    /// </summary>
    public enum ModalidadeDeFrete
    {
        /// <summary>
        /// Contratação do Frete por conta do Remetente (CIF)
        /// </summary>
        [Description("Contratação do Frete por conta do Remetente (CIF)")]
        ContratacaoFreteRemetente = 1,

        /// <summary>
        /// Contratação do Frete por conta do Destinatário (FOB)
        /// </summary>
        [Description("Contratação do Frete por conta do Destinatário (FOB)")]
        ContratacaoFreteDestinatario = 2,

        /// <summary>
        /// Contratação do Frete por conta de Terceiros
        /// </summary>
        [Description("Contratação do Frete por conta de Terceiros")]
        ContratacaoFreteTerceiros = 3,

        /// <summary>
        /// Transporte Próprio por conta do Remetente
        /// </summary>
        [Description("Transporte Próprio por conta do Remetente")]
        TransporteProprioRemetente = 4,

        /// <summary>
        /// Transporte Próprio por conta do Destinatário
        /// </summary>
        [Description("Transporte Próprio por conta do Destinatário")]
        TransporteProprioDestinatario = 5,

        /// <summary>
        /// Sem Ocorrência de Transporte
        /// </summary>
        [Description("Sem Ocorrência de Transporte")]
        SemTransporte = 9
        
    }

    /// <summary>
    /// This list is numbered 0, 1, 2, 9, unlike ModalidadeDeFrete, even though the meanings
    /// overlap. Converting between the two enums by casting the number gives the wrong option. For
    /// example, 1 here is Destinatário/Remetente, while 1 in ModalidadeDeFrete is Remetente.
    /// </summary>
    public enum ModalidadeDeFreteCTE
    {
        /// <summary>
        /// Contratação do Frete por conta do Emitente
        /// </summary>
        [Description("Contratação do Frete por conta do Emitente")]
        ContratacaoFreteEmitente = 0,

        /// <summary>
        /// Contratação do Frete por conta do Destinatário/Remetente
        /// </summary>
        [Description("Contratação do Frete por conta do Destinatário/Remetente")]
        ContratacaoFreteDestinatarioRemetente = 1,

        /// <summary>
        /// Contratação do Frete por conta de Terceiros/Outros
        /// </summary>
        [Description("Contratação do Frete por conta de Terceiros/Outros")]
        ContratacaoFreteTerceirosOutros = 2,

        /// <summary>
        /// Sem Cobrança de Frete
        /// </summary>
        [Description("Sem Cobrança de Frete")]
        SemCobrancaFrete = 9
        
    }

    /// <summary>
    /// Values start at 1, so default(FinalidadeNF), which is 0, is not a named member.
    /// Uninitialized fields need an explicit value before use.
    /// </summary>
    public enum FinalidadeNF
    {
        /// <summary>
        /// NF-e Normal
        /// </summary>
        [Description("NFe Normal")]
        NFeNormal = 1,
        /// <summary>
        /// NF-e Complementar
        /// </summary>
        [Description("NFe Complementar")]
        NFeComplementar = 2,
        /// <summary>
        /// NF-e de Ajuste
        /// </summary>
        [Description("NFe de Ajuste")]
        NFedeAjuste = 3,
        /// <summary>
        /// NF-e de Devolução/Retorno
        /// </summary>
        [Description("NFe de Devolução/Retorno")]
        NFedeDevolucaoRetorno = 4
    }

    /// <summary>
    /// Values start at 0, so an uninitialized field reads as Normal.
    /// </summary>
    public enum TipoCTE
    {
        /// <summary>
        /// CT-e Normal
        /// </summary>
        [Description("Normal")]
        Normal = 0,
        /// <summary>
        /// CT-e Complementar
        /// </summary>
        [Description("Complementar")]
        Complementar = 1,
        /// <summary>
        /// CT-e de Anulação
        /// </summary>
        [Description("Anulação")]
        Anulacao = 2,
        /// <summary>
        /// CT-e de Substituição
        /// </summary>
        [Description("Substituição")]
        Substituicao = 3
    }

    /// <summary>
    /// Gerencial is declared last but holds 0, so it is the default value. Its description is
    /// "Outros", so lists built from Description show "Outros" rather than the member name. The
    /// other members run 1 to 4.
    /// </summary>
    public enum TipoEmissaoDocumento
    {
        /// <summary>
        /// NF-e
        /// </summary>
        [Description("NF-e")]
        NF_e = 1,
        /// <summary>
        /// NFC-e
        /// </summary>
        [Description("NFC-e")]
        NFC_e = 2,
        /// <summary>
        /// NFS-e
        /// </summary>
        [Description("NFS-e")]
        NFS_e = 3,
        /// <summary>
        /// CF-e - SAT
        /// </summary>
        [Description("CF-e - SAT")]
        CF_e = 4,
        /// <summary>
        /// Outros
        /// </summary>
        [Description("Outros")]
        Gerencial = 0
    }

    /// <summary>
    /// Numbered 1 to 27 in alphabetical order of the state's full name, for example Amapá (3)
    /// before Amazonas (4). These are not IBGE state codes, so map by name, not by number. The
    /// member names are the two-letter abbreviations, so a UF string such as the one
    /// ConsultaEndereco returns parses directly with Enum.Parse. 0 is not a member.
    /// </summary>
    public enum EstadosBrasileiros
    {
        /// <summary>
        /// Acre
        /// </summary>
        [Description("Acre")]
        AC = 1,
        /// <summary>
        /// Alagoas
        /// </summary>
        [Description("Alagoas")]
        AL = 2,
        /// <summary>
        /// Amapá
        /// </summary>
        [Description("Amapá")]
        AP = 3,
        /// <summary>
        /// Amazonas
        /// </summary>
        [Description("Amazonas")]
        AM = 4,
        /// <summary>
        /// Bahia
        /// </summary>
        [Description("Bahia")]
        BA = 5,
        /// <summary>
        /// Ceará
        /// </summary>
        [Description("Ceará")]
        CE = 6,
        /// <summary>
        /// Distrito Federal
        /// </summary>
        [Description("Distrito Federal")]
        DF = 7,
        /// <summary>
        /// Espírito Santo
        /// </summary>
        [Description("Espírito Santo")]
        ES = 8,
        /// <summary>
        /// Goiás
        /// </summary>
        [Description("Goiás")]
        GO = 9,
        /// <summary>
        /// Maranhão
        /// </summary>
        [Description("Maranhão")]
        MA = 10,
        /// <summary>
        /// Mato Grosso
        /// </summary>
        [Description("Mato Grosso")]
        MT = 11,
        /// <summary>
        /// Mato Grosso do Sul
        /// </summary>
        [Description("Mato Grosso do Sul")]
        MS = 12,
        /// <summary>
        /// Minas Gerais
        /// </summary>
        [Description("Minas Gerais")]
        MG = 13,
        /// <summary>
        /// Pará
        /// </summary>
        [Description("Pará")]
        PA = 14,
        /// <summary>
        /// Paraíba
        /// </summary>
        [Description("Paraíba")]
        PB = 15,
        /// <summary>
        /// Paraná
        /// </summary>
        [Description("Paraná")]
        PR = 16,
        /// <summary>
        /// Pernambuco
        /// </summary>
        [Description("Pernambuco")]
        PE = 17,
        /// <summary>
        /// Piauí
        /// </summary>
        [Description("Piauí")]
        PI = 18,
        /// <summary>
        /// Rio de Janeiro
        /// </summary>
        [Description("Rio de Janeiro")]
        RJ = 19,
        /// <summary>
        /// Rio Grande do Norte
        /// </summary>
        [Description("Rio Grande do Norte")]
        RN = 20,
        /// <summary>
        /// Rio Grande do Sul
        /// </summary>
        [Description("Rio Grande do Sul")]
        RS = 21,
        /// <summary>
        /// Rondônia
        /// </summary>
        [Description("Rondônia")]
        RO = 22,
        /// <summary>
        /// Roraima
        /// </summary>
        [Description("Roraima")]
        RR = 23,
        /// <summary>
        /// Santa Catarina
        /// </summary>
        [Description("Santa Catarina")]
        SC = 24,
        /// <summary>
        /// São Paulo
        /// </summary>
        [Description("São Paulo")]
        SP = 25,
        /// <summary>
        /// Sergipe
        /// </summary>
        [Description("Sergipe")]
        SE = 26,
        /// <summary>
        /// Tocantins
        /// </summary>
        [Description("Tocantins")]
        TO = 27
    }

    /// <summary>
    /// Values 1 to 7, with no 0, so the default is not a named member. Members 4 to 6 are the
    /// exempt-production counterparts of 1 to 3. Descriptions 5 and 6 end with a semicolon, and
    /// code comparing Description text must match that exactly.
    /// </summary>
    public enum IndicativoAquisicaoProdutorRural
    {
        /// <summary>
        /// Aquisição de produção de produtor rural pessoa física ou segurado especial em geral
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa física ou segurado especial em geral")]
        AquisicaoProdutoRuralPFSeguradoGeral = 1,

        /// <summary>
        /// Aquisição de produção de produtor rural pessoa física ou segurado especial em geral por entidade executora do Programa de Aquisição de Alimentos - PAA
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa física ou segurado especial em geral por entidade executora do Programa de Aquisição de Alimentos - PAA")]
        AquisicaoProdutoRuralPFSeguradoGeral_PAA = 2,

        /// <summary>
        /// Aquisição de produção de produtor rural pessoa jurídica por entidade executora do PAA
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa jurídica por entidade executora do PAA")]
        AquisicaoProdutoRuralPJ_PAA = 3,

        /// <summary>
        /// Aquisição de produção de produtor rural pessoa física ou segurado especial em geral - Produção isenta(Lei 13.606 / 2018)
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa física ou segurado especial em geral - Produção isenta(Lei 13.606 / 2018)")]
        AquisicaoProdutoRuralPFSeguradoGeralIsento = 4,

        /// <summary>
        /// Aquisição de produção de produtor rural pessoa física ou segurado especial em geral por entidade executora do PAA - Produção isenta(Lei 13.606 / 2018);
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa física ou segurado especial em geral por entidade executora do PAA - Produção isenta(Lei 13.606 / 2018);")]
        AquisicaoProdutoRuralPFSeguradoGeralIsento_PAA = 5,

        /// <summary>
        /// Aquisição de produção de produtor rural pessoa jurídica por entidade executora do PAA - Produção isenta(Lei 13.606 / 2018);
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa jurídica por entidade executora do PAA - Produção isenta(Lei 13.606 / 2018);")]
        AquisicaoProdutoRuralPJIsento_PAA = 6,

        /// <summary>
        /// Aquisição de produção de produtor rural pessoa física ou segurado especial para fins de exportação
        /// </summary>
        [Description("Aquisição de produção de produtor rural pessoa física ou segurado especial para fins de exportação")]
        AquisicaoProdutoRuralPFSeguradoExportacao = 7
        
    }

    /// <summary>
    /// Only 1 and 2 are defined, so an uninitialized value (0) is unnamed.
    /// </summary>
    public enum TipoTributacaoContribuicaoPrevidenciaria
    {
        [Description("Comercialização da Produção")]
        ComercializacaoProducao = 1,
        [Description("Folha de Pagamento")]
        FolhaPagamento = 2
    }
}
