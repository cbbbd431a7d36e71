namespace Jalritor.NF_e
{
    /// <summary>
    /// Zero is SemImpressora, so a default or unset value means no printer. Each of the three
    /// brands has a 32 and a 64 variant.
    /// </summary>
    public enum ModeloImpressora_NFCE
    {
        SemImpressora = 0,
        /// <summary>
        /// Bematechs_MP20CH32
        /// </summary>
        Bematech_32 = 1,
        /// <summary>
        /// Bematechs_MP20CH64
        /// </summary>
        Bematech_64 = 2,
        /// <summary>
        /// EpsonTMT20_32
        /// </summary>
        Epson_32 = 3,
        /// <summary>
        /// EpsonTMT20_64
        /// </summary>
        Epson_64 = 4,
        PDF = 5,
        /// <summary>
        /// Darumas DR800_32
        /// </summary>
        Daruma_32 = 6,
        /// <summary>
        /// Darumas DR800_64
        /// </summary>
        Daruma_64 = 7,
        /// <summary>
        /// Imprimir para a impressora setada no Windows
        /// </summary>
        ImpressoraWindows = 8,
        Bematech20ILC = 9,
        Bematech4200TH = 10,
        Epson_T70ii = 11,
        TicketEpson = 12,
        ElginI7 = 13,
        ElginI9 = 14,
        GPRINTER = 15,
        INNERPRINTER = 16,
        ESCPOS = 17,
        ComandosPersonalizados_Termica = 18,
        Impressora_Laser = 19,
        PDFA4 = 20,
        PDFA4_Auto = 21,
        SAT_SaveBox = 22,
        // Other names the PDV uses for the models above.
        Nenhuma = SemImpressora,
        NenhumaImpressora = SemImpressora,
        ImpressoraTermicaWindows = ImpressoraWindows
    }
    /// <summary>
    /// The values go up from zero in steps of one, so Padrao is the default.
    /// </summary>
    public enum LayoutDanfe
    {
        Padrao = 0,
        LogoMaior = 1,
        Padrao_EmbalagemVolumeProdutos = 2,
        LogoMaior_EmbalagemVolumeProdutos = 3,
        DanfeSimplificado80mm = 4
    }
    /// <summary>
    /// The values are not contiguous (1, 6, 7). Casting any other integer gives a value with no
    /// name.
    /// </summary>
    public enum Tipo_Emissao_NFE
    {
        Normal = 1,
        SVC_AN = 6,
        SVC_RS = 7
    }

    /// <summary>
    /// No member is zero, so a default instance holds an unnamed value.
    /// </summary>
    public enum Situacao_NFE
    {
        Uso_Autorizado = 1,
        Uso_Cancelado = 2,
        Uso_Denegado = 3,
        Emitida__Aguardando_Protocolo_ou_Denegada = 4
    }

    public enum Tipo_Manifestacao_NFE
    {
        //As tags do evento devem ser formadas pela literal manif seguida dos 6 dígitos do tpEvento do evento relacionado. Segue a lista de eventos de Manifestação do Destinatário:
        ConfirmacaoDaOperacao               = 210200,
        /// <summary>
        /// Each value is the six-digit event code that the tag name is built from, as the comment
        /// above says.
        /// </summary>
        CienciaDaEmissao                    = 210210,
        DesconhecimentoDaOperacao           = 210220,
        OperacaoNaoRealizada                = 210240
    }
    /// <summary>
    /// No values are given, so the declaration order sets the numbers. Inserting or reordering
    /// members shifts every value after that point. Only some members carry a Description text, and
    /// the rest have none.
    /// </summary>
    public enum Tipo_Prefixo_Arquivo_NFE
    {
        env_,
        env_ret_,
        [System.ComponentModel.Description("-procCancNFe")]
        can_,
        can_ret_,
        [System.ComponentModel.Description("-ped-inut")]
        inut_,
        [System.ComponentModel.Description("-inu")]
        inut_ret,
        con_,
        con_ret_,
        status_,
        status_ret_,
        [System.ComponentModel.Description("-procNFe")]
        dist_,
        dist_ret_,
        [System.ComponentModel.Description("-ped-CCe")]
        cart_,
        [System.ComponentModel.Description("-cart")]
        cart_ret_,
        con_rec,
        con_rec_ret_,
        cfe_ret,
        cfe_can_ret,
        [System.ComponentModel.Description("-procNFe")]
        Autorizado,
        [System.ComponentModel.Description("-procCancNFe")]
        Cancelamento
    }

    /// <summary>
    /// The numbering starts at 1, so the default of 0 matches no service.
    /// </summary>
    public enum Tipo_Servico_NFE
    {
        Solic_Auto_Uso_NFE = 1,
        Solic_Cancelamento = 2,
        Solic_Inutilizacao = 3,
        Con_Situacao_NFE = 4,
        Con_Status_Servico = 5,
        Distribuicao = 6
    }

    /// <summary>
    /// The numbering starts at 1, so zero is not a valid state.
    /// </summary>
    public enum Tipo_Situacao_NFE
    {
        Nao_processado_Sefaz = 1,
        Processado_Sefaz = 2,
        Retorno_Atualizado = 3,
        Contigencia = 4,
        Cancelada = 5
    }

    /// <summary>
    /// Situation of an emitted note as the PDV reads NFe.Situacao (2 as the replies write it).
    /// </summary>
    public enum Status
    {
        Emissao_Finalizada_Autorizado = 2,
        Cancelado = Tipo_Situacao_NFE.Cancelada
    }

    /// <summary>
    /// Situation written to NFe.Situacao by the transmission and event replies.
    /// </summary>
    public enum Situacao
    {
        Transmitida = 1,
        Autorizado = 2,
        DenegadoOuRejeitado = 3,
        Erro = 4
    }

    /// <summary>
    /// Outcome of a SEFAZ reply as the receipt and status queries read it.
    /// </summary>
    public enum NotaFiscalSituacao
    {
        NaoEnviado = 0,
        Autorizado = 1,
        DocumentoInvalido = 2,
        Contingencia = 3
    }

    /// <summary>
    /// Payment indicator (indPag) by its layout code.
    /// </summary>
    public enum ItemIndPagFormaPg
    {
        Avista = 0,
        Aprazo = 1
    }

    /// <summary>
    /// Situation of a queried NF-e as written to NFe.Situacao (same numbers as Situacao).
    /// </summary>
    public enum StatusNFe
    {
        AUTORIZADA = 2,
        RECUSADA = 3
    }

    /// <summary>
    /// cStatus values set by the program itself, outside the SEFAZ reply codes.
    /// </summary>
    public enum StatusEspecial
    {
        TRANSMISSAO_INVALIDA = -1
    }

    /// <summary>
    /// Fiscal document model by its layout code (mod).
    /// </summary>
    public static class ModeloDocumento
    {
        public const string NFe = "55";
        public const string NFCe = "65";
    }
}
