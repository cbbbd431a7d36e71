if (schema_id(N'agro') is null) exec(N'create schema [agro]');
if (schema_id(N'agrotoxico') is null) exec(N'create schema [agrotoxico]');
if (schema_id(N'Basf') is null) exec(N'create schema [Basf]');
if (schema_id(N'corteva') is null) exec(N'create schema [corteva]');
if (schema_id(N'crm') is null) exec(N'create schema [crm]');
if (schema_id(N'est') is null) exec(N'create schema [est]');
if (schema_id(N'frota') is null) exec(N'create schema [frota]');
if (schema_id(N'paf') is null) exec(N'create schema [paf]');
if (schema_id(N'qion') is null) exec(N'create schema [qion]');
if (schema_id(N'rastreabilidade') is null) exec(N'create schema [rastreabilidade]');
if (schema_id(N'sellout') is null) exec(N'create schema [sellout]');
if (schema_id(N'syngenta') is null) exec(N'create schema [syngenta]');
if (schema_id(N'tributacao') is null) exec(N'create schema [tributacao]');
if object_id(N'[dbo].[TAB_Acessos]') is null create table [dbo].[TAB_Acessos] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [Data] [datetime] not null,
    [CodMenu] [int] not null default 0,
    [QuantidadeAcessos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AgendamentoEntregaItens]') is null create table [dbo].[TAB_AgendamentoEntregaItens] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](9, 2) null,
    [Reagendado] [decimal](9, 2) null,
    [CodPreVendaItens] [int] not null default 0,
    [CodAgendamentoEntregaItensOrigem] [int] null,
    [CodAgendamentoEntregas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AgendamentoEntregas]') is null create table [dbo].[TAB_AgendamentoEntregas] (
    [Cod] [int] not null identity,
    [CodPreVendas] [int] not null default 0,
    [CodAgendamentoEntregaTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AgendamentoEntregaTipos]') is null create table [dbo].[TAB_AgendamentoEntregaTipos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AgendamentoFeriasFuncionarios]') is null create table [dbo].[TAB_AgendamentoFeriasFuncionarios] (
    [Cod] [int] not null identity,
    [CodFuncionarios] [int] not null default 0,
    [DataInicioAgendamentoFerias] [datetime] not null,
    [DataFinalAgendamentoFerias] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Alertas]') is null create table [dbo].[TAB_Alertas] (
    [Cod] [int] not null identity,
    [CodConfiguradorEnvioMensagem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AlertasCriterios]') is null create table [dbo].[TAB_AlertasCriterios] (
    [Cod] [int] not null identity,
    [CodAlertas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AlertasDestinatarios]') is null create table [dbo].[TAB_AlertasDestinatarios] (
    [Cod] [int] not null identity,
    [CodAlertas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Aplicacoes]') is null create table [dbo].[TAB_Aplicacoes] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodPai] [int] null,
    [Nivel] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ART]') is null create table [dbo].[TAB_ART] (
    [Cod] [int] not null,
    [Ativo] [bit] null,
    [CodCidades] [int] null,
    [CodEmpresas] [int] null,
    [CPF] [nvarchar](max) null,
    [Email] [nvarchar](max) null,
    [Endereco] [nvarchar](max) null,
    [NomeTecnico] [nvarchar](max) null,
    [NrCrea] [nvarchar](max) null,
    [NrReceita] [int] null,
    [Telefone] [nvarchar](max) null,
    [TipoProfissional] [tinyint] not null default 0,
    [CertificadoDigital] [varbinary](max) null,
    [SenhaCertificadoDigital] [nvarchar](max) null,
    [AssinarDigitalmenteQuandoEmiteReceita] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ART_Controle]') is null create table [dbo].[TAB_ART_Controle] (
    [Cod] [int] not null identity,
    [CodArt] [int] null,
    [ART] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AssinaturasEletronicasConfiguracoes]') is null create table [dbo].[TAB_AssinaturasEletronicasConfiguracoes] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [Descricao] [nvarchar](max) null,
    [Token] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AssinaturasEletronicasConfiguracoesMensagens]') is null create table [dbo].[TAB_AssinaturasEletronicasConfiguracoesMensagens] (
    [Cod] [int] not null identity,
    [IntegraTipoDocumento] [bit] null,
    [TipoDocumentoIntegrar] [int] not null default 0,
    [IdPasta] [int] null,
    [DestinatariosSolicitacaoAssinatura] [nvarchar](max) null,
    [ValidadeSolicitacaoAssinatura] [int] null,
    [MensagemSolicitacaoAssinatura] [nvarchar](max) null,
    [AssuntoSolicitacaoAssinatura] [nvarchar](max) null,
    [EnviarSolicitacaoAssinaturaWhatsApp] [bit] null,
    [EnviarDocumentoUnico] [bit] null,
    [CodAssinaturasEletronicasConfiguracoes] [int] not null default 0,
    [CodTemplatesMensagens] [int] null,
    [CodConfiguradorProvedores] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AssinaturasEletronicasDePara]') is null create table [dbo].[TAB_AssinaturasEletronicasDePara] (
    [Cod] [int] not null identity,
    [NomeComponente] [nvarchar](max) null,
    [ValorTag] [nvarchar](max) null,
    [TipoDocumentoIntegrar] [int] not null default 0,
    [CodAssinaturasEletronicasConfiguracoes] [int] not null default 0,
    [CodTemplatesMensagensComponentes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AssinaturasEletronicasDocumentos]') is null create table [dbo].[TAB_AssinaturasEletronicasDocumentos] (
    [CodDocumentoOrigem] [int] not null,
    [TipoDocumentoOrigem] [int] not null,
    [CodEmpresas] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [IdDocumento] [int] null,
    [ChaveDocumento] [nvarchar](max) null,
    [IdPasta] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Assinado] [bit] null,
    [UrlDownload] [nvarchar](max) null,
    [Arquivo] [varbinary](max) null,
    primary key ([CodDocumentoOrigem], [TipoDocumentoOrigem])
);
if object_id(N'[dbo].[TAB_AssinaturasEletronicasDocumentosSolicitacoes]') is null create table [dbo].[TAB_AssinaturasEletronicasDocumentosSolicitacoes] (
    [Cod] [int] not null identity,
    [IdSolicitacaoAssinatura] [int] not null default 0,
    [ChaveSolicitacaoAssinatura] [nvarchar](max) null,
    [ChaveDocumento] [nvarchar](max) null,
    [Destinatarios] [nvarchar](max) null,
    [Status] [int] not null default 0,
    [DataVencimento] [datetime] null,
    [DataEnvio] [datetime] null,
    [DataUltimaAlteracao] [datetime] null,
    [NumSolicitacao] [nvarchar](max) null,
    [Situacao] [nvarchar](max) null,
    [XML] [nvarchar](max) null,
    [CodAssinaturasEletronicasDocumentos] [int] null,
    [TipoDocumentoOrigem] [int] null,
    [CodAssinaturasEletronicasDePara] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Auditoria]') is null create table [dbo].[TAB_Auditoria] (
    [Cod] [int] not null identity,
    [Acao] [varchar](15) null,
    [Texto] [varchar](2000) null,
    [Objeto] [varchar](100) null,
    [Chave] [varchar](30) null,
    [Pagina] [varchar](100) null,
    [CodUsuarios] [int] not null default 0,
    [CodigoUsuarioPortal] [int] null,
    [Data] [datetime] not null,
    [IP] [varchar](20) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynCamposJSON]') is null create table [dbo].[TAB_AurynCamposJSON] (
    [Cod] [int] not null identity,
    [DescricaoGrupo] [nvarchar](max) null,
    [DescricaoCampo] [nvarchar](max) null,
    [DescricaoCampoFilho] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynClientes]') is null create table [dbo].[TAB_AurynClientes] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [CodAurynCliente] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynConfiguracoes]') is null create table [dbo].[TAB_AurynConfiguracoes] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodEmpresasFotos] [int] not null default 0,
    [CodOrdensServicosNewTiposFotos] [int] not null default 0,
    [CodOrdensServicosNewTipos] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodOrdensServicosNewStatusFotos] [int] null,
    [LoginAuryn] [nvarchar](max) null,
    [SenhaAuryn] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynConfiguracoesCheckListObjetos]') is null create table [dbo].[TAB_AurynConfiguracoesCheckListObjetos] (
    [Cod] [int] not null identity,
    [CodObjetosConfiguracaoCheckList] [int] not null default 0,
    [CodAurynCamposJSON] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynPendencias]') is null create table [dbo].[TAB_AurynPendencias] (
    [Cod] [int] not null identity,
    [NumeroPedido] [int] not null default 0,
    [Data] [datetime] not null,
    [Hora] [nvarchar](max) null,
    [CodFuncionario] [int] not null default 0,
    [TabelaDePreco] [nvarchar](max) null,
    [IdUsuario] [int] null,
    [ClienteAurynParceiro] [bit] not null default 0,
    [CodAurynCliente] [int] not null default 0,
    [NomeCliente] [nvarchar](max) null,
    [CPFCNPJCliente] [nvarchar](max) null,
    [CepCliente] [nvarchar](max) null,
    [EnderecoCliente] [nvarchar](max) null,
    [EnderecoComplementoCliente] [nvarchar](max) null,
    [EnderecoNumeroCliente] [nvarchar](max) null,
    [BairroCliente] [nvarchar](max) null,
    [CidadeCliente] [nvarchar](max) null,
    [UFCliente] [nvarchar](max) null,
    [TelefoneCliente] [nvarchar](max) null,
    [EmailCliente] [nvarchar](max) null,
    [ObservacaoCliente] [nvarchar](max) null,
    [ValorTotal] [decimal](18, 2) not null default 0,
    [LogSincronizacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynPendenciasCheckListObjetos]') is null create table [dbo].[TAB_AurynPendenciasCheckListObjetos] (
    [Cod] [int] not null identity,
    [CodAurynPendencias] [int] not null default 0,
    [CodObjetosConfiguracaoCheckList] [int] not null default 0,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynPendenciasProdutos]') is null create table [dbo].[TAB_AurynPendenciasProdutos] (
    [Cod] [int] not null identity,
    [CodAurynPendencias] [int] not null default 0,
    [IdProduto] [int] null,
    [DescricaoProduto] [nvarchar](max) null,
    [IdModelo] [int] null,
    [DescricaoModelo] [nvarchar](max) null,
    [IdTamanho] [int] null,
    [DescricaoTamanho] [nvarchar](max) null,
    [IdCapa] [int] null,
    [DescricaoCapa] [nvarchar](max) null,
    [IdEstojo] [int] null,
    [DescricaoEstojo] [nvarchar](max) null,
    [Quantidade] [int] not null default 0,
    [Valor] [decimal](18, 2) not null default 0,
    [LogSincronizacao] [nvarchar](max) null,
    [CodIntegracaoTipoPapel] [int] null,
    [DescricaoTipoPapel] [nvarchar](max) null,
    [CodIntegracaoSubtipoPapel] [int] null,
    [DescricaoSubtipoPapel] [nvarchar](max) null,
    [TemBorda] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynProdutos]') is null create table [dbo].[TAB_AurynProdutos] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [CodigoIntegracaoProduto] [int] not null default 0,
    [CodigoIntegracaoModelo] [int] null,
    [CodigoIntegracaoTamanho] [int] null,
    [DescricaoTamanho] [nvarchar](max) null,
    [CodigoIntegracaoCapa] [int] null,
    [DescricaoCapa] [nvarchar](max) null,
    [CodigoIntegracaoEstojo] [int] null,
    [DescricaoEstojo] [nvarchar](max) null,
    [Valor] [decimal](18, 2) null,
    [CodIntegracaoTipoPapel] [int] null,
    [CodIntegracaoSubtipoPapel] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AurynTabelasPrecos]') is null create table [dbo].[TAB_AurynTabelasPrecos] (
    [Cod] [int] not null identity,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [TabelaPrecoAuryn] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AutorizacaoFaturamentoNew]') is null create table [dbo].[TAB_AutorizacaoFaturamentoNew] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_AutorizacaoFaturamentoNewItens]') is null create table [dbo].[TAB_AutorizacaoFaturamentoNewItens] (
    [Cod] [int] not null identity,
    [CodAutorizacaoFaturamentoNew] [int] not null default 0,
    [Quantidade] [decimal](18, 2) null,
    [RegistrarBaixaCreditosRoyaltiesRalsarex] [bit] null,
    [IDBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [QuantidadeBaixaCreditosRoyaltiesRalsarex] [int] null,
    [StatusBaixaCreditosRoyaltiesRalsarex] [tinyint] null,
    [MensagemBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [DataBaixaCreditosRoyaltiesRalsarex] [datetime] null,
    [ValorTotal] [decimal](10, 2) null,
    [ValorUnitario] [decimal](12, 8) null,
    [ValorUnitarioCompraFixacao] [decimal](12, 8) null,
    [ValorFunrural] [decimal](8, 2) null,
    [ValorSenar] [decimal](8, 2) null,
    [ValorSenarCompraFixacao] [decimal](8, 2) null,
    [ValorRoyalties] [decimal](8, 2) null,
    [ValorLiquido] [decimal](10, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Bancos]') is null create table [dbo].[TAB_Bancos] (
    [TipoBanco] [nvarchar](max) null,
    [Cod] [int] not null identity,
    [EmiteBoleto] [bit] null,
    [IntermediadorPagamentoMulta] [decimal](5, 2) null,
    [IntermediadorPagamentoJurosMora] [decimal](5, 2) null,
    [CobrancaValorJurosMoraDia] [money] null,
    [CobrancaMulta] [money] null,
    [CodEmpresas] [int] null,
    [CodBancosLiquidacaoRetornos] [int] null,
    [ControlarFechamentoCaixa] [bit] not null default 0,
    [Descricao] [nvarchar](max) null,
    [ABCBrasilAceite] [nvarchar](max) null,
    [ABCBrasilCarteira] [nvarchar](max) null,
    [ABCBrasilCodigoCedente] [nvarchar](max) null,
    [ABCBrasilCodigoDesconto] [int] null,
    [ABCBrasilCodigoJurosMora] [int] null,
    [ABCBrasilCodigoLiquidacao] [nvarchar](max) null,
    [ABCBrasilCodigoOperacao] [nvarchar](max) null,
    [ABCBrasilCodigoProtesto] [int] null,
    [ABCBrasilDesconto] [decimal](18, 2) null,
    [ABCBrasilMulta] [decimal](18, 2) null,
    [ABCBrasilNumeroDiasProtesto] [int] null,
    [ABCBrasilSequenciaArquivo] [int] null,
    [ABCBrasilValorJurosMoraDia] [decimal](18, 2) null,
    [Agencia] [nvarchar](max) null,
    [AgruparLancamentosPix] [bit] null,
    [AilosAceite] [nvarchar](max) null,
    [AilosCarteira] [nvarchar](max) null,
    [AilosCodigoCedente] [nvarchar](max) null,
    [AilosCodigoDesconto] [int] null,
    [AilosCodigoJurosMora] [int] null,
    [AilosCodigoLiquidacao] [nvarchar](max) null,
    [AilosCodigoProtesto] [int] null,
    [AilosConvenio] [nvarchar](max) null,
    [AilosDesconto] [decimal](18, 2) null,
    [AilosMulta] [decimal](18, 2) null,
    [AilosNumeroDiasProtesto] [int] null,
    [AilosSequenciaArquivo] [int] null,
    [AilosValorJurosMoraDia] [decimal](18, 2) null,
    [AtualizacaoChaveTransacao] [nvarchar](max) null,
    [BancoNordesteAceite] [nvarchar](max) null,
    [BancoNordesteCarteira] [nvarchar](max) null,
    [BancoNordesteCodigoDesconto] [int] null,
    [BancoNordesteCodigoJurosMora] [int] null,
    [BancoNordesteCodigoLiquidacao] [nvarchar](max) null,
    [BancoNordesteCodigoProtesto] [int] null,
    [BancoNordesteDesconto] [decimal](18, 2) null,
    [BancoNordesteMulta] [decimal](18, 2) null,
    [BancoNordesteNumeroDiasProtesto] [int] null,
    [BancoNordesteSequenciaArquivo] [int] null,
    [BancoNordesteValorJurosMora] [decimal](18, 2) null,
    [BancoVinculado] [int] not null default 0,
    [BanrisulAceite] [nvarchar](max) null,
    [BanrisulCarteira] [nvarchar](max) null,
    [BanrisulCodigoCedente] [nvarchar](max) null,
    [BanrisulCodigoDesconto] [int] null,
    [BanrisulCodigoJurosMora] [int] null,
    [BanrisulCodigoLiquidacao] [nvarchar](max) null,
    [BanrisulCodigoProtesto] [int] null,
    [BanrisulDesconto] [decimal](18, 2) null,
    [BanrisulMulta] [decimal](18, 2) null,
    [BanrisulNumeroDiasProtesto] [int] null,
    [BanrisulSequenciaArquivo] [int] null,
    [BanrisulValorJurosMoraDia] [decimal](18, 2) null,
    [BanrisulVersaoLayout] [nvarchar](max) null,
    [BanrisulVersaoLayoutLote] [nvarchar](max) null,
    [BBAceite] [nvarchar](max) null,
    [BBCarteira] [nvarchar](max) null,
    [BBCodigoCedente] [nvarchar](max) null,
    [BBCodigoDesconto] [int] null,
    [BBCodigoJurosMora] [int] null,
    [BBCodigoLiquidacao] [nvarchar](max) null,
    [BBCodigoProtesto] [int] null,
    [BBConvenio] [nvarchar](max) null,
    [BBDesconto] [decimal](18, 2) null,
    [BBLayout] [nvarchar](max) null,
    [BBMulta] [decimal](18, 2) null,
    [BBNumeroDiasProtesto] [int] null,
    [BBSequenciaArquivo] [int] null,
    [BBValorJurosMoraDia] [decimal](18, 2) null,
    [BIBAceite] [nvarchar](max) null,
    [BIBCarteira] [nvarchar](max) null,
    [BIBCodigoCedente] [nvarchar](max) null,
    [BIBCodigoJurosMora] [int] null,
    [BIBCodigoLiquidacao] [nvarchar](max) null,
    [BIBCodigoOperacao] [nvarchar](max) null,
    [BIBConvenio] [nvarchar](max) null,
    [BIBMulta] [decimal](18, 2) null,
    [BIBNumeroDiasProtesto] [int] null,
    [BIBSequenciaArquivo] [int] null,
    [BIBValorJurosMoraDia] [decimal](18, 2) null,
    [BMPAceite] [nvarchar](max) null,
    [BMPCarteira] [nvarchar](max) null,
    [BMPCodigoCedente] [nvarchar](max) null,
    [BMPCodigoLiquidacao] [nvarchar](max) null,
    [BMPMulta] [decimal](18, 2) null,
    [BMPNumeroDiasProtesto] [int] null,
    [BMPSequenciaArquivo] [int] null,
    [BMPValorJurosMoraDia] [decimal](18, 2) null,
    [BradescoAceite] [nvarchar](max) null,
    [BradescoCarteira] [nvarchar](max) null,
    [BradescoCodigoCedente] [nvarchar](max) null,
    [BradescoCodigoDesconto] [int] null,
    [BradescoCodigoJurosMora] [int] null,
    [BradescoCodigoLiquidacao] [nvarchar](max) null,
    [BradescoCodigoProtesto] [int] null,
    [BradescoContaFaturizacao] [nvarchar](max) null,
    [BradescoConvenio] [nvarchar](max) null,
    [BradescoDesconto] [decimal](18, 2) null,
    [BradescoLayout] [nvarchar](max) null,
    [BradescoMulta] [decimal](18, 2) null,
    [BradescoNumeroDiasProtesto] [int] null,
    [BradescoSequenciaArquivo] [int] null,
    [BradescoValorJurosMoraDia] [decimal](18, 2) null,
    [BS2Aceite] [nvarchar](max) null,
    [BS2Carteira] [nvarchar](max) null,
    [BS2CodigoCedente] [nvarchar](max) null,
    [BS2CodigoLiquidacao] [nvarchar](max) null,
    [BS2Multa] [decimal](18, 2) null,
    [BS2NumeroDiasProtesto] [int] null,
    [BS2SequenciaArquivo] [int] null,
    [BS2ValorJurosMoraDia] [decimal](18, 2) null,
    [C6BankAceite] [nvarchar](max) null,
    [C6BankCarteira] [nvarchar](max) null,
    [C6BankCodigoCedente] [nvarchar](max) null,
    [C6BankCodigoLiquidacao] [nvarchar](max) null,
    [C6BankMulta] [decimal](18, 2) null,
    [C6BankNumeroDiasProtesto] [int] null,
    [C6BankSequenciaArquivo] [int] null,
    [C6BankValorJurosMoraDia] [decimal](18, 2) null,
    [CaixaAceite] [nvarchar](max) null,
    [CaixaCarteira] [nvarchar](max) null,
    [CaixaCodigoCedente] [nvarchar](max) null,
    [CaixaCodigoJurosMora] [int] null,
    [CaixaCodigoLiquidacao] [nvarchar](max) null,
    [CaixaCodigoProtesto] [int] null,
    [CaixaConvenio] [nvarchar](max) null,
    [CaixaDesconto] [decimal](18, 2) null,
    [CaixaLayout] [nvarchar](max) null,
    [CaixaMulta] [decimal](18, 2) null,
    [CaixaNumeroDiasProtesto] [int] null,
    [CaixaSequenciaArquivo] [int] null,
    [CaixaValorJurosMoraDia] [decimal](18, 2) null,
    [ChavePIX] [nvarchar](max) null,
    [ChaveTransacao] [nvarchar](max) null,
    [CitiBankAceite] [nvarchar](max) null,
    [CitiBankCarteira] [nvarchar](max) null,
    [CitiBankCodigoCedente] [nvarchar](max) null,
    [CitiBankCodigoLiquidacao] [nvarchar](max) null,
    [CitiBankCodigoProtesto] [int] null,
    [CitiBankDesconto] [decimal](18, 2) null,
    [CitiBankIDEmpresa] [nvarchar](max) null,
    [CitiBankMulta] [decimal](18, 2) null,
    [CitiBankNumeroDiasProtesto] [int] null,
    [CitiBankSequenciaArquivo] [int] null,
    [CitiBankValorJurosMoraDia] [decimal](18, 2) null,
    [ClientIDPIX] [nvarchar](max) null,
    [ClientSecretPIX] [nvarchar](max) null,
    [CNPJCedente] [nvarchar](max) null,
    [CobrancaAbreviaturaArquivo] [nvarchar](max) null,
    [CobrancaAceite] [nvarchar](max) null,
    [CobrancaAgenciaBancoVinculado] [nvarchar](max) null,
    [CobrancaCarteira] [nvarchar](max) null,
    [CobrancaCarteiraBancoVinculado] [nvarchar](max) null,
    [CobrancaCodigoCedente] [nvarchar](max) null,
    [CobrancaCodigoCedenteBancoVinculado] [nvarchar](max) null,
    [CobrancaCodigoDesconto] [int] null,
    [CobrancaCodigoJurosMora] [int] null,
    [CobrancaCodigoLiquidacao] [nvarchar](max) null,
    [CobrancaCodigoNegativacao] [int] null,
    [CobrancaCodigoOperacao] [nvarchar](max) null,
    [CobrancaCodigoProtesto] [int] null,
    [CobrancaContaFaturizacao] [nvarchar](max) null,
    [CobrancaContaTitulosDescontados] [nvarchar](max) null,
    [CobrancaConvenio] [nvarchar](max) null,
    [CobrancaCooperativa] [nvarchar](max) null,
    [CobrancaDesconto] [decimal](18, 2) null,
    [CobrancaDiasLimitePagamento] [int] null,
    [CobrancaIDEmpresa] [nvarchar](max) null,
    [CobrancaLayout] [nvarchar](max) null,
    [CobrancaNumeroDiasNegativacao] [int] null,
    [CobrancaNumeroDiasProtesto] [int] null,
    [CobrancaParametroMovimento] [nvarchar](max) null,
    [CobrancaPosto] [nvarchar](max) null,
    [CobrancaSequenciaArquivo] [int] null,
    [CobrancaTipoArquivo] [int] null,
    [CobrancaTipoCarteira] [nvarchar](max) null,
    [CobrancaUsaCamposGenericos] [bit] null,
    [CobrancaVersaoAPI] [int] null,
    [CobrancaVersaoLayout] [nvarchar](max) null,
    [CobrancaVersaoLayoutLote] [nvarchar](max) null,
    [CodigoBeneficiario] [nvarchar](max) null,
    [CodigoInstrucaoMovimentoPagamento] [nvarchar](max) null,
    [CodTipoCarteiraBB] [int] null,
    [Conta] [nvarchar](max) null,
    [ConvenioPagamento] [nvarchar](max) null,
    [CredisisCodigoDesconto] [int] null,
    [CredisisCodigoJurosMora] [int] null,
    [CredisisConvenio] [nvarchar](max) null,
    [CredisisDesconto] [decimal](18, 2) null,
    [CredisisMulta] [decimal](18, 2) null,
    [CredisisValorJurosMora] [decimal](18, 2) null,
    [CresolAceite] [nvarchar](max) null,
    [CresolCarteira] [nvarchar](max) null,
    [CresolCodigoCedente] [nvarchar](max) null,
    [CresolCodigoDesconto] [int] null,
    [CresolCodigoJurosMora] [int] null,
    [CresolCodigoLiquidacao] [nvarchar](max) null,
    [CresolCodigoProtesto] [int] null,
    [CresolConvenio] [nvarchar](max) null,
    [CresolDesconto] [decimal](18, 2) null,
    [CresolMulta] [decimal](18, 2) null,
    [CresolNumeroDiasProtesto] [int] null,
    [CresolSequenciaArquivo] [int] null,
    [CresolValorJurosMoraDia] [decimal](18, 2) null,
    [DataExpiracaoChaveTransacao] [datetime] null,
    [DaycovalAbreviaturaArquivo] [nvarchar](max) null,
    [DaycovalAceite] [nvarchar](max) null,
    [DaycovalCarteira] [nvarchar](max) null,
    [DaycovalCodigoCedente] [nvarchar](max) null,
    [DayCovalCodigoLiquidacao] [nvarchar](max) null,
    [DaycovalCodigoOperacao] [nvarchar](max) null,
    [DaycovalSequenciaArquivo] [int] null,
    [DaycovalValorJurosMoraDia] [decimal](18, 2) null,
    [DescricaoCedente] [nvarchar](max) null,
    [DeveloperApplicationKey] [nvarchar](max) null,
    [DeveloperApplicationKeyPix] [nvarchar](max) null,
    [DigitoAgencia] [nvarchar](max) null,
    [DigitoBanco] [nvarchar](max) null,
    [DigitoConta] [nvarchar](max) null,
    [EmissaoProtesto] [bit] null,
    [GerarChaveAcessoNFeArquivoRemessa] [bit] null,
    [HabilitarDownloadXmlNFe] [bit] null,
    [HSBCAceite] [nvarchar](max) null,
    [HSBCCarteira] [nvarchar](max) null,
    [HSBCCodigoDesconto] [int] null,
    [HSBCCodigoJurosMora] [int] null,
    [HSBCCodigoLiquidacao] [nvarchar](max) null,
    [HSBCCodigoProtesto] [int] null,
    [HSBCDesconto] [decimal](18, 2) null,
    [HSBCMulta] [decimal](18, 2) null,
    [HSBCNumeroDiasProtesto] [int] null,
    [HSBCSequenciaArquivo] [int] null,
    [HSBCValorJurosMoraDia] [decimal](18, 2) null,
    [IntermediadorPagamento] [int] null,
    [IntermediadorPagamentoCaixaPostal] [nvarchar](max) null,
    [IntermediadorPagamentoCertificadoDigitalBytes] [varbinary](max) null,
    [IntermediadorPagamentoChavePix] [nvarchar](max) null,
    [IntermediadorPagamentoClientID] [nvarchar](max) null,
    [IntermediadorPagamentoClientSecret] [nvarchar](max) null,
    [IntermediadorPagamentoContaCedenteNomenclatura] [nvarchar](max) null,
    [IntermediadorPagamentoNumeroBancoNomenclatura] [int] null,
    [IntermediadorPagamentoSenha] [nvarchar](max) null,
    [IntermediadorPagamentoSenhaCertificadoDigital] [nvarchar](max) null,
    [IntermediadorPagamentoSequencialCobranca] [int] null,
    [IntermediadorPagamentoSequencialPagamentos] [int] null,
    [IntermediadorPagamentoTipoAmbiente] [bit] null,
    [IntermediadorPagamentoToken] [nvarchar](max) null,
    [IntermediadorPagamentoTokenAPI] [nvarchar](max) null,
    [IntermediadorPagamentoUrl] [nvarchar](max) null,
    [IntermediadorPagamentoUsuario] [nvarchar](max) null,
    [ItauAceite] [nvarchar](max) null,
    [ItauCarteira] [nvarchar](max) null,
    [ItauCodigoDesconto] [int] null,
    [ItauCodigoLiquidacao] [nvarchar](max) null,
    [ItauCodigoProtesto] [int] null,
    [ItauDesconto] [decimal](18, 2) null,
    [ItauLayout] [nvarchar](max) null,
    [ItauMulta] [decimal](18, 2) null,
    [ItauNumeroDiasProtesto] [int] null,
    [ItauSequenciaArquivo] [int] null,
    [ItauValorJurosMoraDia] [decimal](18, 2) null,
    [LoginAPI] [nvarchar](max) null,
    [NumeroBanco] [int] null,
    [PineAceite] [nvarchar](max) null,
    [PineCarteira] [nvarchar](max) null,
    [PineCodigoCedente] [nvarchar](max) null,
    [PineCodigoLiquidacao] [nvarchar](max) null,
    [PineMulta] [decimal](18, 2) null,
    [PineNumeroDiasProtesto] [int] null,
    [PineSequenciaArquivo] [int] null,
    [PineValorJurosMoraDia] [decimal](18, 2) null,
    [QIAceite] [nvarchar](max) null,
    [QICarteira] [nvarchar](max) null,
    [QICodigoCedente] [nvarchar](max) null,
    [QICodigoLiquidacao] [nvarchar](max) null,
    [QIMulta] [decimal](18, 2) null,
    [QINumeroDiasProtesto] [int] null,
    [QISequenciaArquivo] [int] null,
    [QIValorJurosMoraDia] [decimal](18, 2) null,
    [SafraAceite] [nvarchar](max) null,
    [SafraAgencia] [nvarchar](max) null,
    [SafraCarteira] [nvarchar](max) null,
    [SafraCodigoCedente] [nvarchar](max) null,
    [SafraCodigoDesconto] [int] null,
    [SafraCodigoJurosMora] [int] null,
    [SafraCodigoLiquidacao] [nvarchar](max) null,
    [SafraCodigoProtesto] [int] null,
    [SafraConta] [nvarchar](max) null,
    [SafraContaTitulosDescontados] [nvarchar](max) null,
    [SafraDesconto] [decimal](18, 2) null,
    [SafraDigitoAgencia] [nvarchar](max) null,
    [SafraDigitoConta] [nvarchar](max) null,
    [SafraLayout] [nvarchar](max) null,
    [SafraMulta] [decimal](18, 2) null,
    [SafraNumeroDiasProtesto] [int] null,
    [safraSequenciaArquivo] [int] null,
    [SafraValorJurosMoraDia] [decimal](18, 2) null,
    [SantanderAceite] [nvarchar](max) null,
    [SantanderCarteira] [nvarchar](max) null,
    [SantanderCodigoCedente] [nvarchar](max) null,
    [SantanderCodigoDesconto] [int] null,
    [SantanderCodigoJurosMora] [int] null,
    [SantanderCodigoLiquidacao] [nvarchar](max) null,
    [SantanderCodigoProtesto] [int] null,
    [SantanderDesconto] [decimal](18, 2) null,
    [SantanderMulta] [decimal](18, 2) null,
    [SantanderNumeroDiasProtesto] [int] null,
    [SantanderSequenciaArquivo] [int] null,
    [SantanderValorJurosMoraDia] [decimal](18, 2) null,
    [SenhaAPI] [nvarchar](max) null,
    [SequenciaArquivoPagamento] [int] null,
    [SicoobAceite] [nvarchar](max) null,
    [SicoobCarteira] [nvarchar](max) null,
    [SicoobCodigoCedente] [nvarchar](max) null,
    [SicoobCodigoDesconto] [int] null,
    [SicoobCodigoJurosMora] [int] null,
    [SicoobCodigoLiquidacao] [nvarchar](max) null,
    [SicoobCodigoProtesto] [int] null,
    [SicoobConvenio] [nvarchar](max) null,
    [SicoobDesconto] [decimal](18, 2) null,
    [SicoobLayout] [nvarchar](max) null,
    [SicoobMulta] [decimal](18, 2) null,
    [SicoobNumeroDiasProtesto] [int] null,
    [SicoobSequenciaArquivo] [int] null,
    [SicoobValorJurosMoraDia] [decimal](18, 2) null,
    [SicrediAceite] [nvarchar](max) null,
    [SicrediCodigoCedente] [nvarchar](max) null,
    [SicrediCodigoDesconto] [int] null,
    [SicrediCodigoJurosMora] [int] null,
    [SicrediCodigoLiquidacao] [nvarchar](max) null,
    [SicrediCodigoNegativacao] [int] null,
    [SicrediCodigoProtesto] [int] null,
    [SicrediDesconto] [decimal](18, 2) null,
    [SicrediDescontoAntecipacao] [decimal](18, 2) null,
    [SicrediLayout] [nvarchar](max) null,
    [SicrediMulta] [decimal](18, 2) null,
    [SicrediNumeroDiasProtesto] [int] null,
    [SicrediPosto] [nvarchar](max) null,
    [SicrediSequenciaArquivo] [int] null,
    [SicrediValorJurosMoraDia] [decimal](18, 2) null,
    [SicrediVersaoAPI] [int] null,
    [SofisaAceite] [nvarchar](max) null,
    [SofisaCarteira] [nvarchar](max) null,
    [SofisaCodigoCedente] [nvarchar](max) null,
    [SofisaCodigoDesconto] [int] null,
    [SofisaCodigoJurosMora] [int] null,
    [SofisaCodigoLiquidacao] [nvarchar](max) null,
    [SofisaCodigoProtesto] [int] null,
    [SofisaDesconto] [decimal](18, 2) null,
    [SofisaMulta] [decimal](18, 2) null,
    [SofisaNumeroDiasProtesto] [int] null,
    [SofisaSequenciaArquivo] [int] null,
    [SofisaValorJurosMoraDia] [decimal](18, 2) null,
    [TaxaBanco] [decimal](18, 2) null,
    [TempoDuracaoQRCodePix] [decimal](18, 2) null,
    [Texto] [nvarchar](max) null,
    [TipoComunicacao] [int] not null default 0,
    [TipoDataLancamentoTarifa] [int] null,
    [TipoNossoNumero] [tinyint] null,
    [TokenAPIPIX] [nvarchar](max) null,
    [TokenBasic] [nvarchar](max) null,
    [UnicredAceite] [nvarchar](max) null,
    [UnicredCarteira] [nvarchar](max) null,
    [UnicredCodigoCedente] [nvarchar](max) null,
    [UnicredCodigoDesconto] [int] null,
    [UnicredCodigoJurosMora] [int] null,
    [UnicredCodigoLiquidacao] [nvarchar](max) null,
    [UnicredCodigoProtesto] [int] null,
    [UnicredCooperativa] [nvarchar](max) null,
    [UnicredDesconto] [decimal](18, 2) null,
    [UnicredMulta] [decimal](18, 2) null,
    [UnicredNumeroDiasProtesto] [int] null,
    [UnicredParametroMovimento] [nvarchar](max) null,
    [UnicredSequenciaArquivo] [int] null,
    [UnicredTipoArquivo] [int] null,
    [UnicredValorJurosMoraDia] [decimal](18, 2) null,
    [URLAPIBoletos] [nvarchar](max) null,
    [URLAPIExtratoBancario] [nvarchar](max) null,
    [URLAPIOAuth] [nvarchar](max) null,
    [URLAPIPIX] [nvarchar](max) null,
    [VersaoAPIPixBB] [int] null,
    [VotorantimAceite] [nvarchar](max) null,
    [VotorantimCarteira] [nvarchar](max) null,
    [VotorantimCodigoCedente] [nvarchar](max) null,
    [VotorantimCodigoDesconto] [int] null,
    [VotorantimCodigoJurosMora] [int] null,
    [VotorantimCodigoLiquidacao] [nvarchar](max) null,
    [VotorantimCodigoProtesto] [int] null,
    [VotorantimConvenio] [nvarchar](max) null,
    [VotorantimDesconto] [decimal](18, 2) null,
    [VotorantimMulta] [decimal](18, 2) null,
    [VotorantimNumeroDiasProtesto] [int] null,
    [VotorantimSequenciaArquivo] [int] null,
    [VotorantimValorJurosMoraDia] [decimal](18, 2) null,
    [IntegrarPDV] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BancosCertificados]') is null create table [dbo].[TAB_BancosCertificados] (
    [Cod] [int] not null identity,
    [CodBancos] [int] not null default 0,
    [CodEmpresas] [int] null,
    [CodCidades] [int] null,
    [Estado] [nvarchar](max) null,
    [Email] [nvarchar](max) null,
    [DataCriacao] [datetime] null,
    [DataVencimento] [datetime] null,
    [Status] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    [PrivateKey] [varbinary](max) null,
    [PublicKey] [varbinary](max) null,
    [RequisicaoCertificado] [varbinary](max) null,
    [CertificadoDigital] [varbinary](max) null,
    [ClientIDItau] [varbinary](max) null,
    [TokenTemporarioItau] [varbinary](max) null,
    [ChaveSessaoItau] [varbinary](max) null,
    [TAB_Cidades_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BancosEmpresas]') is null create table [dbo].[TAB_BancosEmpresas] (
    [Cod] [int] not null identity,
    [CodBancos] [int] null,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BancosWebhooks]') is null create table [dbo].[TAB_BancosWebhooks] (
    [Cod] [int] not null identity,
    [CodBancos] [int] not null default 0,
    [Ativo] [bit] not null default 0,
    [CodTokenAPI] [int] not null default 0,
    [HorarioLimitePix] [nvarchar](max) null,
    [TempoDuracaoQRCodePixPedidosPreVenda] [decimal](18, 2) not null default 0,
    [UrlWebhook] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BandeirasCartao]') is null create table [dbo].[TAB_BandeirasCartao] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [UtilizaTEF] [bit] null,
    [UtilizaPOS] [bit] null,
    [Ativo] [int] not null default 0,
    [DiasRecebimentoCredito] [int] null,
    [DiasRecebimentoDebito] [int] null,
    [ObrigarIDTransacaoCartao] [bit] null,
    [TipoTransacaoPermitida] [tinyint] null,
    [TipoIntegrador] [int] null,
    [CodBancosVinculado] [int] null,
    [CodClientes] [int] null,
    [IdentificacaoTef] [nvarchar](max) null,
    [FormaPIX] [bit] not null default 0,
    [CodigoBandeira] [nvarchar](max) null,
    [CodigoOperadora] [nvarchar](max) null,
    [NaoConsiderarDiasUteisGerarParcelas] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BandeirasCartaoEmpresas]') is null create table [dbo].[TAB_BandeirasCartaoEmpresas] (
    [Cod] [int] not null identity,
    [CodBandeirasCartao] [int] null,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BandeirasCartaoTaxasCredito]') is null create table [dbo].[TAB_BandeirasCartaoTaxasCredito] (
    [Cod] [int] not null identity,
    [CodBandeirasCartao] [int] not null default 0,
    [CodEmpresas] [int] not null default 0,
    [Parcela] [tinyint] not null default 0,
    [PercentualTaxaAdministradora] [decimal](18, 2) not null default 0,
    [DiasRecebimentoCreditoFaixaParcela] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_BandeirasCartaoTaxasDebito]') is null create table [dbo].[TAB_BandeirasCartaoTaxasDebito] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CamposEspecificos]') is null create table [dbo].[TAB_CamposEspecificos] (
    [Cod] [int] not null identity,
    [CodCamposEspecificosConfigurador] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CamposEspecificosConfigurador]') is null create table [dbo].[TAB_CamposEspecificosConfigurador] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CamposEspecificosLista]') is null create table [dbo].[TAB_CamposEspecificosLista] (
    [Cod] [int] not null identity,
    [CodCamposEspecificos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Categorias]') is null create table [dbo].[TAB_Categorias] (
    [Cod] [int] not null,
    [Descricao] [nvarchar](max) null,
    [TipoCategoriaSemente] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CategoriaSementesIntegracoesEstaduais]') is null create table [dbo].[TAB_CategoriaSementesIntegracoesEstaduais] (
    [Cod] [int] not null identity,
    [CodCategoria] [int] not null default 0,
    [TipoIntegracaoEstadual] [int] not null default 0,
    [CodIntegracaoEstadual] [int] not null default 0,
    [DescricaoIntegracaoEstadual] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CentrosCusto]') is null create table [dbo].[TAB_CentrosCusto] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CentrosCustoEmpresas]') is null create table [dbo].[TAB_CentrosCustoEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodCentrosCusto] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CentrosCustoSubCentrosCusto]') is null create table [dbo].[TAB_CentrosCustoSubCentrosCusto] (
    [Cod] [int] not null identity,
    [CodCentrosCusto] [int] not null default 0,
    [CodSubCentrosCusto] [int] not null default 0,
    [Situacao] [tinyint] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Cheques]') is null create table [dbo].[TAB_Cheques] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [CodClientes] [int] null,
    [CodEmpresas] [int] null,
    [Tipo] [nvarchar](max) null,
    [Vencimento] [datetime] null,
    [Liquidado] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ChequesArquivos]') is null create table [dbo].[TAB_ChequesArquivos] (
    [Cod] [int] not null identity,
    [CodCheques] [int] null,
    [CodUsuarios] [int] null,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CIAPDepreciacoes]') is null create table [dbo].[TAB_CIAPDepreciacoes] (
    [Cod] [int] not null identity,
    [AnoMes] [nvarchar](6) null,
    [CodEmpresas] [int] null,
    [CodigoCreditoApuracao] [nvarchar](8) null,
    [ValorParcela] [decimal](15, 2) null,
    [TAB_Empresas_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Cidades]') is null create table [dbo].[TAB_Cidades] (
    [Cod] [int] not null identity,
    [DataUltimaAlteracao] [datetime] null,
    [CodTipologia] [int] null,
    [Descricao] [nvarchar](max) null,
    [Estado] [nvarchar](max) null,
    [CodCidadeIBGE] [int] null,
    [CodEstadoIBGE] [int] null,
    [Lat] [nvarchar](max) null,
    [Lng] [nvarchar](max) null,
    [AliquotaISSQN] [decimal](18, 2) null,
    [CodPaisIBGE] [int] null,
    [NomePaisIBGE] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CidadesCulturas]') is null create table [dbo].[TAB_CidadesCulturas] (
    [Cod] [int] not null identity,
    [CodCulturas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Clientes]') is null create table [dbo].[TAB_Clientes] (
    [Cod] [int] not null identity,
    [Ativo] [bit] null,
    [NomeFantasia] [nvarchar](max) null,
    [RG] [nvarchar](max) null,
    [InscricaoEstadual] [nvarchar](max) null,
    [Endereco] [nvarchar](max) null,
    [EnderecoNumero] [nvarchar](max) null,
    [EnderecoComplemento] [nvarchar](max) null,
    [Bairro] [nvarchar](max) null,
    [CEP] [nvarchar](max) null,
    [CodVendedores] [int] null,
    [Cliente] [bit] null,
    [Fornecedor] [bit] null,
    [Funcionario] [bit] null,
    [Transportador] [bit] null,
    [Bloqueado] [int] null,
    [BloquearAlteracaoTabelaPrecoAPP] [bit] null,
    [Contato] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [CREA] [nvarchar](max) null,
    [Renasem] [nvarchar](max) null,
    [DataNascimento] [datetime] null,
    [DataUltimaAlteracao] [datetime] null,
    [CodBancos] [int] null,
    [CodCondicoes] [int] null,
    [CodNaturezaOperacao] [int] null,
    [CodProdutosPrecosTipos] [int] null,
    [CodProdutosPrecosTiposMinimo] [int] null,
    [FormasPagamento] [int] null,
    [CodClientesGrupoEconomico] [int] null,
    [CodClientesCanal] [int] null,
    [CodAtividades] [int] null,
    [ValidadeLimiteCredito] [datetime] null,
    [TipoDiasToleranciaAtrasoTitulos] [int] null,
    [TipoFrete] [int] null,
    [PrazoMaximo] [int] null,
    [Email] [nvarchar](max) null,
    [Tipo] [int] null,
    [InscricaoMunicipal] [nvarchar](max) null,
    [PontoReferencia] [nvarchar](max) null,
    [Sexo] [tinyint] null,
    [EstadoCivil] [int] null,
    [UtilizarEnderecoPrincipalCobranca] [bit] null,
    [EnderecoPagamento] [nvarchar](max) null,
    [EnderecoNumeroPagamento] [nvarchar](max) null,
    [EnderecoComplementoPagamento] [nvarchar](max) null,
    [BairroPagamento] [nvarchar](max) null,
    [CEPPagamento] [nvarchar](max) null,
    [CodCidadesPagamento] [int] null,
    [CertificadoDigital] [varbinary](max) null,
    [SenhaCertificadoDigital] [nvarchar](max) null,
    [AssinarDigitalmenteQuandoEmiteDocumento] [bit] null,
    [DataBloqueio] [datetime] null,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [LimiteCredito] [money] null,
    [ValorDespesasAcessoriasNotaFiscal] [decimal](15, 2) null,
    [ToleranciaAtrazoTitulos] [decimal](4, 0) null,
    [AliquotaIRRF] [decimal](5, 2) null,
    [ValorFrete] [money] null,
    [InscricaoSuframa] [nvarchar](9) null,
    [PercentualDescontoFinanceiro] [decimal](4, 2) null,
    [CodEcommerceUltimaAlteracao] [int] null,
    [CodUsuariosUltimaAlteracao] [int] null,
    [CodRotas] [int] null,
    [CodClientesAtividadeFiscal] [int] null,
    [CodClientesSituacao] [int] null,
    [TipoAssociacaoProduto] [int] null,
    [Descricao] [nvarchar](max) null,
    [TipoPessoa] [bit] null,
    [CodCidades] [int] null,
    [CodClientesCategoria] [int] null,
    [CodTipologia] [int] null,
    [Associado] [bit] null,
    [CNPJ] [nvarchar](max) null,
    [CPF] [nvarchar](max) null,
    [CNAE] [nvarchar](max) null,
    [ContribuinteContribuicaoPrevidenciaria] [tinyint] null,
    [TipoTributacaoContribuicaoPrevidenciaria] [int] null,
    [ContribuinteICMS] [tinyint] null,
    [OptantePeloSimples] [int] null,
    [DataCadastro] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesAreas]') is null create table [dbo].[TAB_ClientesAreas] (
    [Cod] [int] not null identity,
    [Area] [decimal](15, 2) null,
    [Produtividade] [decimal](15, 2) null,
    [PercentualPotencial] [decimal](5, 2) null,
    [PercentualExplorarRecebimentoGraos] [decimal](5, 2) null,
    [AreaGlobalIE] [decimal](15, 2) null,
    [AreaIrrigada] [decimal](15, 2) null,
    [QuantidadeSCArrendamento] [decimal](15, 2) null,
    [CodCulturas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodClientesInscricoes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesAtividadeFiscal]') is null create table [dbo].[TAB_ClientesAtividadeFiscal] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [ConsumidorFinal] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesAtividades]') is null create table [dbo].[TAB_ClientesAtividades] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesAtividadesIntegracoes]') is null create table [dbo].[TAB_ClientesAtividadesIntegracoes] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    [Integracao] [int] not null default 0,
    [Identificador] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesCategoria]') is null create table [dbo].[TAB_ClientesCategoria] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesCategoriaKeune]') is null create table [dbo].[TAB_ClientesCategoriaKeune] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesCpfCnpjAutorizadosDowloadDFe]') is null create table [dbo].[TAB_ClientesCpfCnpjAutorizadosDowloadDFe] (
    [Cod] [int] not null identity,
    [CodClientes] [int] null,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesDadosBancarios]') is null create table [dbo].[TAB_ClientesDadosBancarios] (
    [Cod] [int] not null identity,
    [Limite] [money] null,
    [CodClientes] [int] null,
    [Banco] [nvarchar](max) null,
    [Agencia] [nvarchar](max) null,
    [Conta] [nvarchar](max) null,
    [ObservacoesBancarias] [nvarchar](max) null,
    [Telefone] [nvarchar](max) null,
    [Ativo] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesECommerce]') is null create table [dbo].[TAB_ClientesECommerce] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodigoClienteIntegracao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesEmail]') is null create table [dbo].[TAB_ClientesEmail] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Email] [nvarchar](max) null,
    [Tipo] [int] not null default 0,
    [UtilizarSolicitacaoAssinaturaEletronicaEmail] [bit] null,
    [CodClientes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesEnderecos]') is null create table [dbo].[TAB_ClientesEnderecos] (
    [Cod] [int] not null identity,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [CodClientes] [int] null,
    [Endereco] [nvarchar](max) null,
    [EnderecoNumero] [nvarchar](max) null,
    [EnderecoComplemento] [nvarchar](max) null,
    [Bairro] [nvarchar](max) null,
    [CodCidades] [int] null,
    [CEP] [nvarchar](max) null,
    [PontoReferencia] [varchar](200) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesFuncionarios]') is null create table [dbo].[TAB_ClientesFuncionarios] (
    [Cod] [int] not null identity,
    [CodFuncionarios] [int] null,
    [CodClientes] [int] null,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesGrupoEconomico]') is null create table [dbo].[TAB_ClientesGrupoEconomico] (
    [CodClientes] [int] not null,
    [CodClientesGrupoEconomico] [int] not null,
    [ValorLimiteCredito] [decimal](15, 2) null,
    primary key ([CodClientes], [CodClientesGrupoEconomico])
);
if object_id(N'[dbo].[TAB_ClientesInscricoes]') is null create table [dbo].[TAB_ClientesInscricoes] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Inscricao] [nvarchar](max) null,
    [Endereco] [nvarchar](max) null,
    [EnderecoNumero] [nvarchar](max) null,
    [EnderecoComplemento] [nvarchar](max) null,
    [Bairro] [nvarchar](max) null,
    [CEP] [nvarchar](max) null,
    [CodFuncionarios] [int] null,
    [Inativo] [bit] null,
    [LiminarFunrural] [nvarchar](max) null,
    [NumeroCAEPF] [nvarchar](max) null,
    [Pomar] [nvarchar](max) null,
    [TipoFunrural] [int] null,
    [CodCidades] [int] null,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [CodClientes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesLimiteCreditoHistorico]') is null create table [dbo].[TAB_ClientesLimiteCreditoHistorico] (
    [Cod] [int] not null identity,
    [LimiteCredito] [decimal](15, 2) null,
    [Validade] [date] null,
    [CodClientes] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesLocaisAplicacao]') is null create table [dbo].[TAB_ClientesLocaisAplicacao] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [CodClientesInscricoes] [int] null,
    [Latitude] [nvarchar](max) null,
    [Longitude] [nvarchar](max) null,
    [TipoIntegracao] [int] null,
    [CodigoIntegracao] [int] null,
    [DescricaoIntegracao] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesOcorrencias]') is null create table [dbo].[TAB_ClientesOcorrencias] (
    [Cod] [int] not null identity,
    [Tipo] [int] null,
    [Finalizado] [bit] null,
    [Texto] [nvarchar](max) null,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodUsuariosCriador] [int] null,
    [Data] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesPontosFidelidade]') is null create table [dbo].[TAB_ClientesPontosFidelidade] (
    [Cod] [int] not null identity,
    [DataLiberacao] [datetime] null,
    [DataExpiracao] [datetime] null,
    [Tipo] [nvarchar](max) null,
    [Situacao] [nvarchar](max) null,
    [Pontos] [decimal](19, 4) null,
    [PontosRetirados] [decimal](19, 4) null,
    [CodClientes] [int] null,
    [CodNotas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesProdutosPrecos]') is null create table [dbo].[TAB_ClientesProdutosPrecos] (
    [Cod] [int] not null identity,
    [Preco] [decimal](16, 4) null,
    [CodClientes] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesSituacao]') is null create table [dbo].[TAB_ClientesSituacao] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [SituacaoPadrao] [int] null,
    [Cor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesTipologia]') is null create table [dbo].[TAB_ClientesTipologia] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesVeiculos]') is null create table [dbo].[TAB_ClientesVeiculos] (
    [Cod] [int] not null identity,
    [Ativo] [bit] null,
    [CapacidadeCarga] [money] null,
    [Tara] [money] null,
    [AnoFabricacao] [int] null,
    [AnoModelo] [int] null,
    [CodClientes] [int] not null default 0,
    [Chassi] [nvarchar](max) null,
    [Cor] [nvarchar](max) null,
    [CPFMotorista] [nvarchar](max) null,
    [DescricaoVeiculos] [nvarchar](max) null,
    [Marca] [nvarchar](max) null,
    [Modelo] [nvarchar](max) null,
    [NomeMotorista] [nvarchar](max) null,
    [NumeroSerie] [nvarchar](max) null,
    [OBS] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    [Placa] [nvarchar](max) null,
    [Rastreador] [nvarchar](max) null,
    [Renavam] [nvarchar](max) null,
    [RNTC] [nvarchar](max) null,
    [TipoCarroceria] [nvarchar](max) null,
    [TipoRodado] [nvarchar](max) null,
    [UF] [nvarchar](max) null,
    [DataVencimentoIPVA] [datetime] null,
    [DataValidadeTacografo] [datetime] null,
    [CapacidadeTanque] [decimal](18, 2) null,
    [CodFuncionarios] [int] null,
    [CodCentrosCusto] [int] not null default 0,
    [CodSubCentrosCusto] [int] null,
    [IntegraViagemSofit] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesVeiculosImagens]') is null create table [dbo].[TAB_ClientesVeiculosImagens] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesVisitas]') is null create table [dbo].[TAB_ClientesVisitas] (
    [Cod] [int] not null identity,
    [CodFuncionarios] [int] not null default 0,
    [DescricaoCliente] [nvarchar](max) null,
    [CodCidades] [int] null,
    [Status] [int] not null default 0,
    [Situacao] [nvarchar](max) null,
    [MotivoCancelamento] [nvarchar](max) null,
    [DataAgendamento] [datetime] not null,
    [DataCriacao] [datetime] not null,
    [DataVisita] [datetime] null,
    [DataCheckIn] [datetime] null,
    [DataCheckOut] [datetime] null,
    [DataUltimaAlteracao] [datetime] null,
    [Endereco] [nvarchar](max) null,
    [Telefone] [nvarchar](max) null,
    [Objetivo] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    [KmInicial] [int] null,
    [KmFinal] [int] null,
    [CodClientesVisitasTipos] [int] not null default 0,
    [CodCulturas] [int] null,
    [CodClientes] [int] null,
    [CodClientesCanal] [int] null,
    [CodUsuariosRastreamento] [int] null,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesVisitasImagens]') is null create table [dbo].[TAB_ClientesVisitasImagens] (
    [Cod] [int] not null identity,
    [Legenda] [nvarchar](max) null,
    [NomeArquivo] [nvarchar](max) null,
    [DataRegistro] [datetime] null,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [CodClientesVisitas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ClientesVisitasTipos]') is null create table [dbo].[TAB_ClientesVisitasTipos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexConfiguracoes]') is null create table [dbo].[TAB_ComexConfiguracoes] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexDespesas]') is null create table [dbo].[TAB_ComexDespesas] (
    [Cod] [int] not null identity,
    [CodPlanoContas] [int] null,
    [CodSubCentrosCusto] [int] null,
    [CodFinanceiroTipoDocumento] [int] null,
    [CodCentrosCusto] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexDespesasIdentificadores]') is null create table [dbo].[TAB_ComexDespesasIdentificadores] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexDespesasIdentificadoresDespesas]') is null create table [dbo].[TAB_ComexDespesasIdentificadoresDespesas] (
    [Cod] [int] not null identity,
    [CodComexDespesas] [int] not null default 0,
    [CodComexDespesasIdentificadores] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexPortos]') is null create table [dbo].[TAB_ComexPortos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [UF] [nvarchar](max) null,
    [Tipo] [int] not null default 0,
    [MensagemNF] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessos]') is null create table [dbo].[TAB_ComexProcessos] (
    [Cod] [int] not null identity,
    [FreteMaritimo] [decimal](13, 2) null,
    [ValorDI] [decimal](13, 2) null,
    [TaxaDI] [decimal](13, 4) null,
    [ValorDA] [decimal](13, 2) null,
    [Nacionalizacao] [decimal](13, 2) null,
    [Observacoes] [nvarchar](max) null,
    [CodEmpresas] [int] null,
    [CodComexPortosEmbarque] [int] null,
    [CodComexPortosChegada] [int] null,
    [CodExportador] [int] not null default 0,
    [CodImportador] [int] not null default 0,
    [CodComprador] [int] null,
    [CodAgente] [int] null,
    [CodArmador] [int] null,
    [CodNaturezaOperacao] [int] null,
    [CodComexProcessosStatus] [int] null,
    [Numero] [nvarchar](max) null,
    [NumeroOrigem] [nvarchar](max) null,
    [NumeroBL] [nvarchar](max) null,
    [CanalDI] [int] null,
    [DataRegistroDI] [datetime] null,
    [DataDesembaraco] [datetime] null,
    [DataEmbarque] [datetime] null,
    [DataChegada] [datetime] null,
    [DataPresencaCarga] [datetime] null,
    [FreeTime] [int] null,
    [COCodigo] [nvarchar](max) null,
    [BookingCod] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosArmazenagem]') is null create table [dbo].[TAB_ComexProcessosArmazenagem] (
    [Cod] [int] not null identity,
    [ValorFixo] [decimal](13, 2) null,
    [Acrescimo] [decimal](13, 2) null,
    [CodComexProcessos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosArmazenagemContainer]') is null create table [dbo].[TAB_ComexProcessosArmazenagemContainer] (
    [Cod] [int] not null identity,
    [CodContainer] [int] not null default 0,
    [CodArmazenagem] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosContainer]') is null create table [dbo].[TAB_ComexProcessosContainer] (
    [Cod] [int] not null identity,
    [Peso] [decimal](15, 4) null,
    [CodComexProcessos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosDespesasProdutosRateio]') is null create table [dbo].[TAB_ComexProcessosDespesasProdutosRateio] (
    [Cod] [int] not null identity,
    [CodComexProcessos] [int] not null default 0,
    [CodComexDespesas] [int] not null default 0,
    [CodComexProcessosProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosDocumentos]') is null create table [dbo].[TAB_ComexProcessosDocumentos] (
    [Cod] [int] not null identity,
    [CodComexProcessos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosFinanceiroDespesas]') is null create table [dbo].[TAB_ComexProcessosFinanceiroDespesas] (
    [Cod] [int] not null identity,
    [Data] [datetime] not null,
    [DataInclusao] [datetime] not null,
    [DescricaoArquivoImportado] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    [Valor] [decimal](13, 2) null,
    [CodUsuarios] [int] not null default 0,
    [CodComexProcessos] [int] not null default 0,
    [CodComexDespesas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosFinanceiroPagamentosRecebimentos]') is null create table [dbo].[TAB_ComexProcessosFinanceiroPagamentosRecebimentos] (
    [Cod] [int] not null identity,
    [Valor] [decimal](13, 2) null,
    [Taxa] [decimal](15, 4) null,
    [ValorRS] [decimal](13, 2) null,
    [CodComexProcessos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosProdutos]') is null create table [dbo].[TAB_ComexProcessosProdutos] (
    [Cod] [int] not null identity,
    [ValorUnitario] [decimal](13, 4) null,
    [ValorUnitarioOriginal] [decimal](13, 4) null,
    [Quantidade] [decimal](13, 2) null,
    [Saldo] [decimal](13, 2) null,
    [ValorTotal] [decimal](13, 2) null,
    [PercentualAliquotaICMS] [decimal](5, 2) null,
    [PercentualAliquotaIPI] [decimal](5, 2) null,
    [Peso] [decimal](15, 4) null,
    [CodComexProcessos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosProdutosContainer]') is null create table [dbo].[TAB_ComexProcessosProdutosContainer] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](13, 2) null,
    [CodComexProcessosContainer] [int] not null default 0,
    [CodComexProcessosProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosProdutosLI]') is null create table [dbo].[TAB_ComexProcessosProdutosLI] (
    [Cod] [int] not null identity,
    [CodComexProcessosProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComexProcessosStatus]') is null create table [dbo].[TAB_ComexProcessosStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ComprasItensFaltantes]') is null create table [dbo].[TAB_ComprasItensFaltantes] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](19, 4) null,
    [CodEmpresas] [int] null,
    [CodUsuarios] [int] not null default 0,
    [CodProdutosGradeTipo] [int] null,
    [CodProdutos] [int] not null default 0,
    [DescricaoProduto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConciliadorasCartoesExtratos]') is null create table [dbo].[TAB_ConciliadorasCartoesExtratos] (
    [Cod] [int] not null identity,
    [TipoOperacao] [int] not null default 0,
    [ConciliadoraCartao] [int] not null default 0,
    [IDTransacaoCartao] [nvarchar](max) null,
    [NSUCartao] [nvarchar](max) null,
    [CNPJEmpresa] [nvarchar](max) null,
    [Parcela] [tinyint] not null default 0,
    [TotalParcelas] [tinyint] not null default 0,
    [ValorBruto] [decimal](18, 2) not null default 0,
    [ValorTaxa] [decimal](18, 2) null,
    [ValorTaxaAntecipacao] [decimal](18, 2) null,
    [ValorLiquido] [decimal](18, 2) not null default 0,
    [DataVenda] [datetime] null,
    [DataPagamento] [datetime] null,
    [ConciliacaoRealizada] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Condicoes]') is null create table [dbo].[TAB_Condicoes] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Parcelas] [int] null,
    [IntervaloDias] [nvarchar](max) null,
    [TaxaJuros] [decimal](18, 2) null,
    [JurosFator] [decimal](18, 2) null,
    [Ativo] [bit] null,
    [Acrescimo] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CondicoesEmpresas]') is null create table [dbo].[TAB_CondicoesEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodCondicoes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Configuracao]') is null create table [dbo].[TAB_Configuracao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodUsuarios] [int] null,
    [EmailPadrao] [nvarchar](max) null,
    [EmailMensagem] [nvarchar](max) null,
    [EmailConfirmacaoLeitura] [nvarchar](max) null,
    [EmailOrdemServicoCopia] [nvarchar](max) null,
    [Email] [nvarchar](max) null,
    [Usuario] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [SMTP] [nvarchar](max) null,
    [ServidorRequerAutenticacao] [bit] not null default 0,
    [EmailOrdemCompra] [nvarchar](max) null,
    [UsuarioOrdemCompra] [nvarchar](max) null,
    [SenhaOrdemCompra] [nvarchar](max) null,
    [SMTPOrdemCompra] [nvarchar](max) null,
    [ServidorRequerAutenticacaoOrdemCompra] [bit] not null default 0,
    [EmailPreVenda] [nvarchar](max) null,
    [UsuarioPreVenda] [nvarchar](max) null,
    [SenhaPreVenda] [nvarchar](max) null,
    [SMTPPreVenda] [nvarchar](max) null,
    [ServidorRequerAutenticacaoPreVenda] [bit] not null default 0,
    [EmailOrdemServico] [nvarchar](max) null,
    [UsuarioOrdemServico] [nvarchar](max) null,
    [SenhaOrdemServico] [nvarchar](max) null,
    [SMTPOrdemServico] [nvarchar](max) null,
    [ServidorRequerAutenticacaoOrdemServico] [bit] not null default 0,
    [EmailMalaDireta] [nvarchar](max) null,
    [UsuarioMalaDireta] [nvarchar](max) null,
    [SenhaMalaDireta] [nvarchar](max) null,
    [SMTPMalaDireta] [nvarchar](max) null,
    [ServidorRequerAutenticacaoMalaDireta] [bit] not null default 0,
    [EmailBoletos] [nvarchar](max) null,
    [UsuarioBoletos] [nvarchar](max) null,
    [SenhaBoletos] [nvarchar](max) null,
    [SMTPBoletos] [nvarchar](max) null,
    [ServidorRequerAutenticacaoBoletos] [bit] not null default 0,
    [EmailRotinasAutomaticas] [nvarchar](max) null,
    [UsuarioRotinasAutomaticas] [nvarchar](max) null,
    [SenhaRotinasAutomaticas] [nvarchar](max) null,
    [SMTPRotinasAutomaticas] [nvarchar](max) null,
    [ServidorRequerAutenticacaoRotinasAutomaticas] [bit] null,
    [EmailCRM] [nvarchar](max) null,
    [UsuarioCRM] [nvarchar](max) null,
    [SenhaCRM] [nvarchar](max) null,
    [SMTPCRM] [nvarchar](max) null,
    [ServidorRequerAutenticacaoCRM] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguracaoFCP]') is null create table [dbo].[TAB_ConfiguracaoFCP] (
    [Cod] [int] not null identity,
    [UF] [nvarchar](max) null,
    [NCM] [nvarchar](max) null,
    [AliquotaFCP] [money] null,
    [FinalidadeTributacao] [tinyint] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguracaoIntegracaoCFOPViews]') is null create table [dbo].[TAB_ConfiguracaoIntegracaoCFOPViews] (
    [Cod] [int] not null identity,
    [CFOP] [nvarchar](max) null,
    [DescricaoOperacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguracaoIntegracaoFornecedoresViews]') is null create table [dbo].[TAB_ConfiguracaoIntegracaoFornecedoresViews] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [Tipo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorCodigoBarrasEtiquetas]') is null create table [dbo].[TAB_ConfiguradorCodigoBarrasEtiquetas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [DigitoInicialCodigoBarras] [nvarchar](max) null,
    [TamanhoCodigoBarras] [int] null,
    [DigitoInicialProduto] [int] null,
    [DigitoFinalProduto] [int] null,
    [DigitoInicialReferencia] [int] null,
    [DigitoFinalReferencia] [int] null,
    [DigitoInicialGradeLote] [int] null,
    [DigitoFinalGradeLote] [int] null,
    [DigitoInicialValor] [int] null,
    [DigitoFinalValor] [int] null,
    [ConverterGradeCodigoExterno] [bit] null,
    [BuscaPor] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorEnvioMensagem]') is null create table [dbo].[TAB_ConfiguradorEnvioMensagem] (
    [Cod] [int] not null identity,
    [TextoMensagem] [nvarchar](max) null,
    [TipoConteudoMensagem] [int] not null default 0,
    [ConsultaSQLTemplate] [nvarchar](max) null,
    [FonteDados] [int] null,
    [CodStatusFinalidade] [int] null,
    [EnviarDanfeNota] [bit] null,
    [EnviarBoletosNota] [bit] null,
    [EnviarOrdemEntregaNota] [bit] null,
    [EnviarImpressaoPersonalizada] [bit] null,
    [CodEmpresas] [int] null,
    [CodImpressaoGeradorRelatorioArquivos] [int] null,
    [CodTemplatesMensagens] [int] null,
    [CodConfiguradorProvedores] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorEnvioMensagemDeParaTemplate]') is null create table [dbo].[TAB_ConfiguradorEnvioMensagemDeParaTemplate] (
    [Cod] [int] not null identity,
    [ValorTag] [nvarchar](max) null,
    [Finalidade] [int] not null default 0,
    [NomeComponente] [nvarchar](max) null,
    [CodTemplatesMensagensComponentes] [int] not null default 0,
    [CodConfiguradorEnvioMensagem] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorFasesObra]') is null create table [dbo].[TAB_ConfiguradorFasesObra] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Tipo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorFrete]') is null create table [dbo].[TAB_ConfiguradorFrete] (
    [Cod] [int] not null identity,
    [IntervaloInicialValor] [money] not null default 0,
    [IntervaloFinalValor] [money] not null default 0,
    [ValorFrete] [money] not null default 0,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorGeral]') is null create table [dbo].[TAB_ConfiguradorGeral] (
    [MsgOrdemEntrega] [nvarchar](max) null,
    [Cod] [int] not null,
    [ControlarProdutosLotesDetalhesEmpresas] [tinyint] null,
    [UtilizarGerenciadorComunicacaoWeb] [bit] null,
    [Serial] [nvarchar](max) null,
    [CodClientesConsumidorFinal] [int] null,
    [CodEmpresasIntegracaoEstoquePedidosMobile] [nvarchar](max) null,
    [EmpresasIntegracaoCorteva] [nvarchar](max) null,
    [EmpresasIntegracaoRalsarex] [nvarchar](max) null,
    [TipoFiltroTitulosVendedoresMobile] [int] null,
    [TipoFiltroNotasVendedoresMobile] [int] null,
    [TipoEstoque1] [nvarchar](max) null,
    [TipoEstoque1Cli] [nvarchar](max) null,
    [TipoEstoque1ControlarGradeLote] [bit] null,
    [TipoEstoque1Tipo] [int] null,
    [TipoEstoque2] [nvarchar](max) null,
    [TipoEstoque2Cli] [nvarchar](max) null,
    [TipoEstoque2ControlarGradeLote] [bit] null,
    [TipoEstoque2Tipo] [int] null,
    [TipoEstoque3] [nvarchar](max) null,
    [TipoEstoque3Cli] [nvarchar](max) null,
    [TipoEstoque3ControlarGradeLote] [bit] null,
    [TipoEstoque3Tipo] [int] null,
    [TipoEstoque4] [nvarchar](max) null,
    [TipoEstoque4Cli] [nvarchar](max) null,
    [TipoEstoque4ControlarGradeLote] [bit] null,
    [TipoEstoque4Tipo] [int] null,
    [TipoEstoque5] [nvarchar](max) null,
    [TipoEstoque5Cli] [nvarchar](max) null,
    [TipoEstoque5ControlarGradeLote] [bit] null,
    [TipoEstoque5Tipo] [int] null,
    [TipoEstoque6] [nvarchar](max) null,
    [TipoEstoque6Cli] [nvarchar](max) null,
    [TipoEstoque6ControlarGradeLote] [bit] null,
    [TipoEstoque6Tipo] [int] null,
    [TipoEstoque7] [nvarchar](max) null,
    [TipoEstoque7Cli] [nvarchar](max) null,
    [TipoEstoque7ControlarGradeLote] [bit] null,
    [TipoEstoque7Tipo] [int] null,
    [TipoEstoque8] [nvarchar](max) null,
    [TipoEstoque8Cli] [nvarchar](max) null,
    [TipoEstoque8ControlarGradeLote] [bit] null,
    [TipoEstoque8Tipo] [int] null,
    [TipoEstoque9] [nvarchar](max) null,
    [TipoEstoque9Cli] [nvarchar](max) null,
    [TipoEstoque9ControlarGradeLote] [bit] null,
    [TipoEstoque9Tipo] [int] null,
    [TipoEstoque10] [nvarchar](max) null,
    [TipoEstoque10Cli] [nvarchar](max) null,
    [TipoEstoque10ControlarGradeLote] [bit] null,
    [TipoEstoque10Tipo] [int] null,
    [TipoEstoque11] [nvarchar](max) null,
    [TipoEstoque11Cli] [nvarchar](max) null,
    [TipoEstoque11ControlarGradeLote] [bit] null,
    [TipoEstoque11Tipo] [int] null,
    [TipoEstoque12] [nvarchar](max) null,
    [TipoEstoque12Cli] [nvarchar](max) null,
    [TipoEstoque12ControlarGradeLote] [bit] null,
    [TipoEstoque12Tipo] [int] null,
    [TipoEstoque13] [nvarchar](max) null,
    [TipoEstoque13Cli] [nvarchar](max) null,
    [TipoEstoque13ControlarGradeLote] [bit] null,
    [TipoEstoque13Tipo] [int] null,
    [TipoEstoque14] [nvarchar](max) null,
    [TipoEstoque14Cli] [nvarchar](max) null,
    [TipoEstoque14ControlarGradeLote] [bit] null,
    [TipoEstoque14Tipo] [int] null,
    [TipoEstoque15] [nvarchar](max) null,
    [TipoEstoque15Cli] [nvarchar](max) null,
    [TipoEstoque15ControlarGradeLote] [bit] null,
    [TipoEstoque15Tipo] [int] null,
    [PermiteCadastrarCNPJIEDuplicados] [bit] null,
    [ObrigarClienteTelefone] [bit] null,
    [MostrarDescricaoInscricaoClientes] [tinyint] null,
    [MostrarSomenteClientesVendedor] [tinyint] null,
    [MostrarCidadeCPFCNPJListaSelecaoClientes] [tinyint] null,
    [DataUltimaVerificacaoNCM] [date] null,
    [DataUltimaVerificacaoClassificacaoTributaria] [date] null,
    [PercentualDescontoMaximo] [money] null,
    [ValorPedidoMinimoMobile] [money] null,
    [ValorFretePadraoPedidos] [money] null,
    [ValorMinimoBoleto] [money] null,
    [DespesasAcessoriasClienteNFHoraInicialTurno] [nvarchar](5) null,
    [PercentualCorrecaoPrecoVendaCustoBaseAVista] [decimal](5, 2) null,
    [UtilizarComposicaoPrecoVenda] [bit] not null default 0,
    [ObrigarNCMCotacao] [bit] not null default 0,
    [UtilizaEFDPisCofins] [int] null,
    [VersaoAtual] [nvarchar](max) null,
    [UsarMeiosPagamentos] [int] null,
    [UsarControleValorComercial] [int] null,
    [HabilitaAssociacaoProdutosPorEmpresa] [bit] not null default 0,
    [ControleAprovacaoAlcadasOrdemCompra] [int] not null default 0,
    [HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato] [bit] not null default 0,
    [PlanoContratado] [nvarchar](max) not null default '',
    [SistemaFranquiasLicenca] [bit] not null default 0,
    [DataInicialAcompanhamentoEstoquePortalCliente] [datetime] null,
    [DataFinalAcompanhamentoEstoquePortalCliente] [datetime] null,
    [UsarControleGrade] [bit] null,
    [AnalizarPorEmpresaAuxiliarCompras] [bit] null,
    [MostrarQuantidadeEmbalagemAuxiliarCompras] [tinyint] null,
    [MostrarPesoResumoProdutosRelatorioMovimentacoes] [tinyint] null,
    [NumeroCasasDecimaisValor] [tinyint] null,
    [AnaliseIndicadorTitulosVencidosCliente] [int] null,
    [BloquearVendaClientesComTitulosRenegociados] [tinyint] null,
    [CodigoCliente] [int] null,
    [ConsiderarPedidosLimiteCredito] [tinyint] null,
    [ConsiderarPreVendasLimiteCredito] [tinyint] null,
    [ControlarLimiteCredito] [tinyint] null,
    [ControlarLimiteCreditoCanal] [tinyint] null,
    [ControlarLimiteCreditoGrupoEconomico] [tinyint] null,
    [DiasToleranciaPontualidade] [int] null,
    [EnderecoExternoSistema] [nvarchar](max) null,
    [HabilitarConferenciaValoresBoletos] [tinyint] null,
    [PeriodoAnaliseComprasVendasIndicadoresClientes] [int] null,
    [UtilizarReinf2] [bit] null,
    [AliquotaRAT] [decimal](18, 2) null,
    [ImprimirCubagemProduto] [bit] null,
    [ImprimirTransportadorPedidoExpedicao] [bit] null,
    [TipoEstoqueProprioEFDICMSIPI] [tinyint] null,
    [ConsiderarCustoMedioAtualInventarioCustoRetroativoZero] [bit] null,
    [TokenAcessoVExpenses] [nvarchar](max) null,
    [SalvarArquivosOriundosIntegracaoVExpenses] [bit] not null default 0,
    [UtilizaPassagemStatusAutomaticaPedidos] [bit] not null default 0,
    [GerarVencimentoParcelasEmDiasUteis] [bit] null,
    [AtualizarPrecosAutomaticamente] [tinyint] not null default 0,
    [BloquearAcertoEstoque] [tinyint] null,
    [DiminuirICMSProprioNotaFiscalEntradaCustoProdutos] [tinyint] null,
    [DiminuirPisCofinsNotaFiscalEntradaCustoProdutos] [tinyint] null,
    [EmpresasEstoqueDisponivel] [nvarchar](max) null,
    [FormulaCustoReposicao] [nvarchar](max) null,
    [FormulaEstoqueDisponivel] [nvarchar](max) null,
    [FormulaValorComercial] [nvarchar](max) null,
    [NaoConcederDescontoGeralItensPromocao] [tinyint] null,
    [NaoConsiderarPedidosComprasDisponivel] [tinyint] null,
    [NaoSomarIPICustoProduto] [tinyint] null,
    [TipoGeracaoPrecoVenda] [int] not null default 0,
    [TipoPesquisaPeloCodigodeBarras] [tinyint] null,
    [UsarControleAgrotoxicos] [tinyint] null,
    [UsarControleVendedorGrupos] [tinyint] null,
    [UtilizarRegrasPromocoesPedidos] [tinyint] null,
    [EnviarEmailNfTransportador] [int] null,
    [SalvarArquivosXMLsConsultaNotasDestinadas] [bit] null,
    [SolicitarCFOPProduto] [bit] null,
    [CalcularDIFALApenasClientesNaoContribuintesICMS] [bit] null,
    [TipoReducaoBaseCalculoST] [bit] null,
    [ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual] [int] null,
    [CalcularPesoPorLote] [bit] null,
    [ConsiderarImpostosRelatorios] [bit] null,
    [CamposImpostosRelatorios] [nvarchar](max) null,
    [MostrarPercentualRepresentatividadeVendedorFaturamento] [tinyint] null,
    [DescricaoOrdem] [nvarchar](max) null,
    [ViasOrdemEntrega] [int] null,
    [ImprimirDadosEmpresaOrdemEntrega] [bit] null,
    [NaoImprimirLocalAssinaturaOrdemEntrega] [bit] null,
    [ImprimirMarcaOrdemEntrega] [bit] null,
    [ImprimirCodigoBarraOrdemEntrega] [bit] null,
    [ImprimirPesoOrdemEntrega] [bit] null,
    [ImprimirMarcacaoProdutoValorMenorTabelaPreco] [bit] null,
    [GerarCBOrdemEntrega] [tinyint] null,
    [UtilizaFormasPagamento] [tinyint] null,
    [CodigoAtualizacaoDB] [int] null,
    [CodigoAtualizacaoDBCRM] [int] null,
    [CodigoAtualizacaoDBDSiFrota] [int] null,
    [CodigoAtualizacaoDBEXTPostos] [int] null,
    [CodigoAtualizacaoDBEXTAgro] [int] null,
    [BloquearLancamentoBancoCheques] [bit] null,
    [IntegracaoContabilDevolucaoAutomaticaNatureza] [bit] null,
    [TipoIntegracaoContabil] [int] null,
    [UtilizaFormasPagamentoEntradaFornecedor] [bit] null,
    [LayoutImpressaoPedidos] [int] null,
    [AplicarMascaraTelefones] [bit] null,
    [TipoComissao] [varchar](2) null,
    [BloquearReemissaoBoleto] [bit] null,
    [ManutencaoPrecosCorrigirValoresAcordoTabelaReferencia] [bit] null,
    [CalculaJurosPorAmortizacao] [bit] null,
    [BaseCalculoJuros] [int] null,
    [CalculaDescontosPorAmortizacao] [bit] null,
    [MostrarQuantidadeXMLUNFatorConversao] [bit] null,
    [UtilizarControleCondicaoPagamentoVendas] [bit] null,
    [BloquearNotasFormasPagamentoDiferente] [bit] null,
    [BloquearVendaClienteDevedor] [tinyint] null,
    [EnviarSemGtinEmProdutosSemCodigoBarras] [bit] null,
    [FormasParcelamento] [tinyint] null,
    [HabilitarControleFechamentoCaixaCego] [bit] null,
    [ImprimirVendedorDanfe] [tinyint] null,
    [NaoImprimirDescontosProdutosDanfeNfce] [bit] null,
    [NaoImprimirEspacoDataPagamentoIdentificacaoCarne] [tinyint] null,
    [NumeroViasSangria] [int] null,
    [SomentePermitirTabelaPrecosPadraoCliente] [bit] null,
    [TrocarCodigoProdutoPelaReferencia] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorGeralDescontoMaximoPrazoMedio]') is null create table [dbo].[TAB_ConfiguradorGeralDescontoMaximoPrazoMedio] (
    [Cod] [int] not null identity,
    [PrazoMedioMaximo] [int] not null default 0,
    [PercentualDescontoMaximo] [money] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorGeralNCMFundoReformaRS]') is null create table [dbo].[TAB_ConfiguradorGeralNCMFundoReformaRS] (
    [Cod] [int] not null identity,
    [CST] [nvarchar](max) null,
    [NCM] [nvarchar](8) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorGraos]') is null create table [dbo].[TAB_ConfiguradorGraos] (
    [Cod] [int] not null identity,
    [CodTabelaPrecoDeposito] [int] null,
    [SolicitarClientesTalhoes] [tinyint] null,
    [ValidarDescontoLancamentoRomaneio] [tinyint] null,
    [UtilizaControleEtapasProducoesSementes] [tinyint] null,
    [UtilizarControleArmazemGeral] [tinyint] null,
    [UtilizarControleQuebraTecnica] [bit] null,
    [UtilizarControleTipoVeiculoRomaneio] [bit] null,
    [UsuarioBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [ClientIDBaixarCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [ClientSecretBaixarCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [GrantTypeBaixarCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [AudienceBaixarCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [AccessTokenBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [URLAutenticacaoBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [URLConsumoBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [CodNaturezaPadraoRecebimentoRomaneio] [int] null,
    [CodNaturezaPadraoExpedicaoRomaneio] [int] null,
    [PermiteAlterarQuantidadeTotalGraoProducao] [bit] null,
    [ControlarEstoquesEmTerceirosInventario] [tinyint] null,
    [CustoMedioEmTerceiros] [int] not null default 0,
    [HabilitaControleMoedasCotacao] [bit] null,
    [AssinarDigitalmenteLaudosVistoria] [bit] null,
    [SomarDescontoSecagemEstoqueProprio] [bit] null,
    [ControlarEstoquesDeTerceirosInventario] [bit] null,
    [ImprimirOutrasCultivaresCulturaSoja] [bit] null,
    [ObservacoesTermoConformidadeSementes] [nvarchar](max) null,
    [ImprimirSementesDuras] [tinyint] null,
    [NaoImprimirDescontarQuebraTecnica] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorGraosSafrasBloqueio]') is null create table [dbo].[TAB_ConfiguradorGraosSafrasBloqueio] (
    [Cod] [int] not null identity,
    [Safra] [int] not null default 0,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorNumeracoes]') is null create table [dbo].[TAB_ConfiguradorNumeracoes] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [Numero] [bigint] null,
    [Modelo] [nvarchar](max) null,
    [Serie] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorProvedores]') is null create table [dbo].[TAB_ConfiguradorProvedores] (
    [Cod] [int] not null identity,
    [TipoProvedor] [int] not null default 0,
    [HabilitarEnvioSMSLongo] [bit] not null default 0,
    [Descricao] [nvarchar](max) null,
    [TipoAmbiente] [int] not null default 0,
    [Token] [nvarchar](max) null,
    [Usuario] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [PhoneNumberId] [nvarchar](max) null,
    [WhatsappBusinessId] [nvarchar](max) null,
    [AccessToken] [nvarchar](max) null,
    [IdAplicativo] [nvarchar](max) null,
    [RespostaPadrao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConfiguradorSenhaUsuario]') is null create table [dbo].[TAB_ConfiguradorSenhaUsuario] (
    [Cod] [int] not null identity,
    [QuantidadeMinimaCaracteres] [int] not null default 0,
    [QuantidadeMinimaSimbolos] [int] not null default 0,
    [QuantidadeMinimaCaracteresMaiusculos] [int] not null default 0,
    [QuantidadeMinimaCaracteresNumericos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConhecimentosTransporte]') is null create table [dbo].[TAB_ConhecimentosTransporte] (
    [Cod] [int] not null identity,
    [ValorTotalProdutos] [money] null,
    [PesoBruto] [money] null,
    [PesoLiquido] [money] null,
    [ValorFrete] [money] null,
    [ValorBaseICMS] [money] null,
    [ValorICMS] [money] null,
    [ValorContabil] [money] null,
    [ValorCargaAverbacao] [money] null,
    [AliqPis] [money] null,
    [AliqCofins] [money] null,
    [BaseCalculoPis] [money] null,
    [BaseCalculoCofins] [money] null,
    [ValorPis] [money] null,
    [ValorCofins] [money] null,
    [AliquotaDifal] [money] null,
    [ValorDiferencialAliquota] [money] null,
    [ValorDiferencialAliquotaUFDestino] [money] null,
    [ValorDiferencialAliquotaUFOrigem] [money] null,
    [ValorFCP] [money] null,
    [AliquotaFCP] [money] null,
    [CodMotivoCancelamento] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConhecimentosTransporteDestinados]') is null create table [dbo].[TAB_ConhecimentosTransporteDestinados] (
    [Cod] [int] not null identity,
    [ValorPrestacao] [money] null,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConhecimentosTransporteNFes]') is null create table [dbo].[TAB_ConhecimentosTransporteNFes] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ConhecimentosTransporteOS]') is null create table [dbo].[TAB_ConhecimentosTransporteOS] (
    [Cod] [int] not null identity,
    [AliqPis] [money] null,
    [AliqCofins] [money] null,
    [BaseCalculoPis] [money] null,
    [BaseCalculoCofins] [money] null,
    [ValorPis] [money] null,
    [ValorCofins] [money] null,
    [AliquotaInternaUFDestino] [money] null,
    [AliquotaDifal] [money] null,
    [ValorDiferencialAliquota] [money] null,
    [ValorDiferencialAliquotaUFOrigem] [money] null,
    [ValorDiferencialAliquotaUFDestino] [money] null,
    [ValorFCP] [money] null,
    [AliquotaFCP] [money] null,
    [ValorFrete] [money] null,
    [ValorINSS] [money] null,
    [ValorBaseICMS] [money] null,
    [ValorICMS] [money] null,
    [ValorContabil] [money] null,
    [CodMotivoCancelamento] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Contabilidade]') is null create table [dbo].[TAB_Contabilidade] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [HistoricoComplementar] [nvarchar](100) null,
    [TipoLancamento] [nvarchar](1) null,
    [FechamentoMesAno] [nvarchar](50) null,
    [CodEmpresas] [int] not null default 0,
    [ContaNumero] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContabilidadeDreContas]') is null create table [dbo].[TAB_ContabilidadeDreContas] (
    [Cod] [int] not null,
    [CodContabilidadeDreItens] [int] null,
    [CodPlanoContas] [int] null,
    [RegistroInicialECD] [bit] null,
    [Tipo] [nvarchar](max) null,
    [TAB_ContabilidadeDreItens_Cod] [int] null,
    [Operador] [varchar](1) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContabilidadeDreItens]') is null create table [dbo].[TAB_ContabilidadeDreItens] (
    [Cod] [int] not null,
    [Descricao] [nvarchar](max) null,
    [CodAGL] [nvarchar](10) null,
    [NivelAGL] [nvarchar](10) null,
    [IndVL] [nvarchar](2) null,
    [Sequencia] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContabilidadePlanoContas]') is null create table [dbo].[TAB_ContabilidadePlanoContas] (
    [Cod] [int] not null,
    [Conta] [nvarchar](max) null,
    [CodPlanos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [AgrupamentoFinanceiro] [nvarchar](max) null,
    [NaoListarLivroFiscalCaixa] [bit] null,
    [TipoDespesa] [tinyint] null,
    [IncluirCalculoPDAGROMS] [bit] null,
    [IncluirMovimentoContabilLCDPR] [bit] null,
    [BloquearLancamentosFinanceiro] [bit] null,
    [TipoAnalize] [tinyint] null,
    [ContaNumero] [int] null,
    [NomeGrupoDespesa] [varchar](100) null,
    [Destino] [varchar](50) null,
    [Base] [varchar](50) null,
    [GrauConta] [int] null,
    [PlanoConta] [int] null,
    [TipoConta] [varchar](2) null,
    [Semana] [int] null,
    [subgrupo] [varchar](1) null,
    [CodContaPai] [int] null,
    [PlanoContasReferencial] [varchar](50) null,
    [DataUltimaAlteracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Contatos]') is null create table [dbo].[TAB_Contatos] (
    [Cod] [int] not null identity,
    [CodClientes] [int] null,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Contratos]') is null create table [dbo].[TAB_Contratos] (
    [Cod] [int] not null identity,
    [ValorContrato] [decimal](13, 2) null,
    [ValorFaturamento] [decimal](13, 2) null,
    [PercentualComissao] [decimal](5, 2) null,
    [ValorRoyalties] [decimal](13, 2) null,
    [CodContratosModelos] [int] null,
    [CodEmpresas] [int] not null default 0,
    [CodPlanoContas] [int] null,
    [CodSubCentrosCusto] [int] null,
    [CodCentrosCusto] [int] null,
    [CodContratosIndiceReajuste] [int] null,
    [CodClientes] [int] not null default 0,
    [CodBancos] [int] null,
    [CodNaturezaOperacao] [int] null,
    [CodNaturezaOperacaoFaturamentoVenda] [int] null,
    [CodSetores] [int] not null default 0,
    [CodMotivosCancelamento] [int] null,
    [CodProdutos] [int] not null default 0,
    [CodProdutosFaturamentoVenda] [int] null,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosArquivos]') is null create table [dbo].[TAB_ContratosArquivos] (
    [Cod] [int] not null identity,
    [CodContratos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosDetalhesFaturamentoVenda]') is null create table [dbo].[TAB_ContratosDetalhesFaturamentoVenda] (
    [Cod] [int] not null identity,
    [Valor] [decimal](13, 2) null,
    [Data] [date] null,
    [CodContratos] [int] not null default 0,
    [CodNotas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraos]') is null create table [dbo].[TAB_ContratosGraos] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodClientesEnderecosEntrega] [int] null,
    [CodClientesCorretora] [int] null,
    [CodProdutos] [int] null,
    [CodContratosGraosCPRFormas] [int] null,
    [ComissaoCorretora] [decimal](18, 2) null,
    [Ativo] [bit] null,
    [Data] [datetime] null,
    [DataVencimento] [datetime] null,
    [Quantidade] [decimal](18, 2) null,
    [ValorUnitario] [decimal](20, 8) null,
    [Numero] [nvarchar](max) null,
    [Safra] [nvarchar](max) null,
    [TipoVC] [nvarchar](max) null,
    [TipoComissaoCorretora] [tinyint] null,
    [TipoComissaoVendedor] [tinyint] null,
    [ComissaoVendedor] [decimal](18, 2) null,
    [CodVendedores] [int] null,
    [CodNaturezaOperacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosArquivos]') is null create table [dbo].[TAB_ContratosGraosArquivos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    [CodContratosGraos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosCamposEspecificos]') is null create table [dbo].[TAB_ContratosGraosCamposEspecificos] (
    [Cod] [int] not null identity,
    [CodCamposEspecificos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosCPR]') is null create table [dbo].[TAB_ContratosGraosCPR] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodNaturezaOperacao] [int] null,
    [CodClientes] [int] null,
    [CodClientesInscricoes] [int] null,
    [CodClientesCorretora] [int] null,
    [CodProdutos] [int] null,
    [CodContratosGraosCPROrigem] [int] null,
    [CodContratosGraosCPRFormas] [int] null,
    [CodContratosModelos] [int] null,
    [ComissaoCorretora] [decimal](7, 4) null,
    [ComissaoVendedor] [decimal](18, 2) null,
    [Data] [datetime] null,
    [DataVencimento] [datetime] null,
    [PercentualJuros] [decimal](5, 2) null,
    [PercentualAcrescimos] [decimal](5, 2) null,
    [Quantidade] [int] null,
    [QuantidadeBaixa] [int] null,
    [Safra] [smallint] null,
    [TipoComissaoCorretora] [tinyint] null,
    [TipoComissaoVendedor] [tinyint] null,
    [ValorSaca] [decimal](8, 2) null,
    [ValorTotal] [decimal](12, 2) null,
    [ValorLiquido] [decimal](12, 2) null,
    [ValorFunrural] [decimal](8, 2) null,
    [ValorSenar] [decimal](15, 2) null,
    [CodVendedores] [int] null,
    [CodCulturasTiposGrao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosCPRArquivos]') is null create table [dbo].[TAB_ContratosGraosCPRArquivos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    [CodContratosGraosCPR] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosCPRBaixas]') is null create table [dbo].[TAB_ContratosGraosCPRBaixas] (
    [Cod] [int] not null identity,
    [CodContratosGraosCPR] [int] null,
    [CodAutorizacaoFaturamentoNew] [int] null,
    [CodNotas] [int] null,
    [Quantidade] [int] null,
    [Motivo] [nvarchar](100) null,
    [DataCriacao] [datetime] null,
    [CodUsuariosCriacao] [int] null,
    [Status] [tinyint] null,
    [Origem] [tinyint] null,
    [MotivoCancelamento] [nvarchar](100) null,
    [CodUsuariosCancelamento] [int] null,
    [DataCancelamento] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosCPRCamposEspecificos]') is null create table [dbo].[TAB_ContratosGraosCPRCamposEspecificos] (
    [Cod] [int] not null identity,
    [CodPreVendaItens] [int] null,
    [CodCamposEspecificos] [int] null,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosCPRFormas]') is null create table [dbo].[TAB_ContratosGraosCPRFormas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [HabilitarAssinaturaEletronica] [bit] null,
    [Tipo] [tinyint] null,
    [VendaFixar] [tinyint] null,
    [ReferenciarContratosCompraCPR] [bit] null,
    [NaoValidarSaldos] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosFaturar]') is null create table [dbo].[TAB_ContratosGraosFaturar] (
    [Cod] [int] not null identity,
    [CodContratosGraos] [int] null,
    [Numero] [nvarchar](max) null,
    [Quantidade] [money] null,
    [ValorUnitario] [decimal](20, 8) null,
    [Data] [datetime] null,
    [DataVencimento] [datetime] null,
    [CodClientes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosGraosReferenciasContratosGraosCPR]') is null create table [dbo].[TAB_ContratosGraosReferenciasContratosGraosCPR] (
    [Cod] [int] not null identity,
    [CodContratosGraosCPR] [int] null,
    [CodContratosGraos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosIndicesReajuste]') is null create table [dbo].[TAB_ContratosIndicesReajuste] (
    [Cod] [int] not null identity,
    [PercentualReajuste] [decimal](5, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosItensAtendidos]') is null create table [dbo].[TAB_ContratosItensAtendidos] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](13, 2) null,
    [Valor] [decimal](13, 2) null,
    [CodContratos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosManutencoes]') is null create table [dbo].[TAB_ContratosManutencoes] (
    [Cod] [int] not null identity,
    [ValorAnterior] [decimal](13, 2) null,
    [ValorAtual] [decimal](13, 2) null,
    [CodUsuarios] [int] null,
    [CodContratos] [int] not null default 0,
    [CodMotivos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContratosModelos]') is null create table [dbo].[TAB_ContratosModelos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Cotacoes]') is null create table [dbo].[TAB_Cotacoes] (
    [Cod] [int] not null identity,
    [CodMoedas] [int] not null default 0,
    [CodEmpresas] [int] null,
    [Valor] [decimal](8, 4) null,
    [Data] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Culturas]') is null create table [dbo].[TAB_Culturas] (
    [Cod] [int] not null identity,
    [CodCulturasIntegracaoReceituarioPortal] [int] null,
    [Descricao] [nvarchar](max) null,
    [CustoHA] [decimal](19, 4) null,
    [CodEspeciesSementes] [int] null,
    [CodCulturasTipos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CulturasGrupos]') is null create table [dbo].[TAB_CulturasGrupos] (
    [Cod] [int] not null identity,
    [ValorBaixa] [money] null,
    [ValorMedia] [money] null,
    [ValorAlta] [money] null,
    [CodCulturas] [int] not null default 0,
    [CodProdutosGrupos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CulturasIntegracoes]') is null create table [dbo].[TAB_CulturasIntegracoes] (
    [Cod] [int] not null identity,
    [CodCulturas] [int] not null default 0,
    [TipoIntegracao] [int] not null default 0,
    [CodigoIntegracao] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CulturasTipos]') is null create table [dbo].[TAB_CulturasTipos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CulturasTiposGrao]') is null create table [dbo].[TAB_CulturasTiposGrao] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodCulturas] [int] not null default 0,
    [CodMoedas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CulturasTiposGraoRoyalties]') is null create table [dbo].[TAB_CulturasTiposGraoRoyalties] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_CulturasTiposUmidade]') is null create table [dbo].[TAB_CulturasTiposUmidade] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_DescontosImpurezas]') is null create table [dbo].[TAB_DescontosImpurezas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](200) null,
    [TipoImpureza] [tinyint] not null default 0,
    [CodCulturasTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_DescontosImpurezasFaixaPesos]') is null create table [dbo].[TAB_DescontosImpurezasFaixaPesos] (
    [Cod] [int] not null identity,
    [PesoInicial] [decimal](15, 2) not null default 0,
    [PesoFinal] [decimal](15, 2) not null default 0,
    [PercentualDesconto] [decimal](15, 2) not null default 0,
    [CodDescontoImpureza] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_DespesasVexpenses]') is null create table [dbo].[TAB_DespesasVexpenses] (
    [Cod] [int] not null identity,
    [CodFinanceiroTitulos] [int] null,
    [CodFinanceiroBancosCaixa] [int] null,
    [Numero] [int] not null default 0,
    [CodFuncionarios] [int] not null default 0,
    [Data] [datetime] not null,
    [CodPlanoContas] [int] not null default 0,
    [Valor] [decimal](18, 2) not null default 0,
    [Descricao] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [CodCentroCustos] [int] not null default 0,
    [CodFormaPagamento] [int] not null default 0,
    [DescricaoFormaPagamento] [nvarchar](max) null,
    [UrlImagem] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerce]') is null create table [dbo].[TAB_ECommerce] (
    [Cod] [int] not null identity,
    [OrigemCategorias] [int] null,
    [ValorPedidoMinimo] [decimal](19, 4) null,
    [CodPreVendaConfiguradorStatusEntrada] [int] null,
    [CodPreVendaConfiguradorStatusBaixaTitulo] [int] null,
    [CodEmpresas] [int] not null default 0,
    [CodTokenAPI] [int] null,
    [CodIntermediador] [int] null,
    [CodProdutosPrecosTiposPreco] [int] not null default 0,
    [CodProdutosPrecosTiposPrecoPromocao] [int] null,
    [CodProdutosPrecosTiposPrecoAVista] [int] null,
    [CodProdutosPrecosTiposPrecoMercadoLivre] [int] null,
    [CodNaturezaOperacao] [int] null,
    [Descricao] [nvarchar](max) null,
    [Tipo] [int] not null default 0,
    [WebService] [nvarchar](max) null,
    [ClientID] [int] null,
    [ClientSecret] [nvarchar](max) null,
    [Code] [nvarchar](max) null,
    [TokenNuvemShop] [nvarchar](max) null,
    [UserIDNuvemShop] [int] null,
    [LoginMagento] [nvarchar](max) null,
    [SenhaMagento] [nvarchar](max) null,
    [ConsumerKeyTrayCommerce] [nvarchar](max) null,
    [ConsumerSecretTrayCommerce] [nvarchar](max) null,
    [AccessTokenTrayCommerce] [nvarchar](max) null,
    [RefreshTokenTrayCommerce] [nvarchar](max) null,
    [TipoCadastroVariacaoProdutoTrayCommerce] [int] not null default 0,
    [DataInicioPromocaoTrayCommerce] [datetime] null,
    [DataFimPromocaoTrayCommerce] [datetime] null,
    [ChaveAPILojaIntegrada] [nvarchar](max) null,
    [ChaveAplicacaoLojaIntegrada] [nvarchar](max) null,
    [TipoAmbienteDoocaCommerce] [bit] null,
    [TokenDoocaCommerce] [nvarchar](max) null,
    [TokenMagaZord] [nvarchar](max) null,
    [SenhaMagaZord] [nvarchar](max) null,
    [UrlRedirecionamentoMercadoLivre] [nvarchar](max) null,
    [AppIDMercadoLivre] [nvarchar](max) null,
    [ClientSecretMercadoLivre] [nvarchar](max) null,
    [TipoAmbienteMercadoLivre] [bit] not null default 0,
    [AccessTokenMercadoLivre] [nvarchar](max) null,
    [RefreshTokenMercadoLivre] [nvarchar](max) null,
    [ChaveAPIAnotaMeuPedido] [nvarchar](max) null,
    [TokenHub2b] [nvarchar](max) null,
    [IDTenantHub2b] [int] null,
    [ClientIDHub2b] [nvarchar](max) null,
    [ClientSecretHub2b] [nvarchar](max) null,
    [LoginHub2b] [nvarchar](max) null,
    [SenhaHub2b] [nvarchar](max) null,
    [AccessTokenHub2b] [nvarchar](max) null,
    [RefreshTokenHub2b] [nvarchar](max) null,
    [TokenVNDA] [nvarchar](max) null,
    [ApplicationTokenMercos] [nvarchar](max) null,
    [CompanyTokenMercos] [nvarchar](max) null,
    [EnviarDescricaoProduto] [bit] not null default 0,
    [EnviarTextoProduto] [bit] not null default 0,
    [EnviarReferenciaProduto] [bit] not null default 0,
    [EnviarCodigoProdutoReferenciaProduto] [bit] not null default 0,
    [EnviarPrecoProduto] [bit] not null default 0,
    [EnviarPesoProduto] [bit] not null default 0,
    [EnviarEstoqueProduto] [bit] not null default 0,
    [EnviarDimensaoProduto] [bit] not null default 0,
    [EnviarImagemProduto] [bit] not null default 0,
    [EnviarVideoProduto] [bit] not null default 0,
    [EnviarMarcaProduto] [bit] null,
    [EnviarGradeProduto] [bit] null,
    [EnviarNCMProduto] [bit] not null default 0,
    [EnviarCESTProduto] [bit] not null default 0,
    [EnviarApenasProdutosGradesAssociados] [bit] null,
    [EnviarEstoqueDisponívelMaiorQueZero] [bit] null,
    [UnidadeMedidaPeso] [int] not null default 0,
    [AtualizarPedidosNotasFiscaisEmitidas] [bit] null,
    [DataInicioEnvioNotas] [datetime] null,
    [NaoAtualizarDadosCadastrais] [bit] null,
    [UtilizarControleQuantidadeEmbalagemPedidoPortalCliente] [bit] null,
    [HabilitarAtualizacaoDocumentos] [bit] not null default 0,
    [IntegrarTitulos] [bit] not null default 0,
    [IntegrarDadosEnvio] [bit] not null default 0,
    [IntegraCom] [int] not null default 0,
    [CodFuncionarios] [int] null,
    [ImportarInformacoesClientesLetraMaiuscula] [bit] null,
    [IntegrarPedidosPreVendaVendedorCliente] [bit] not null default 0,
    [AtualizarDadosCadastroClienteIntegracaoPedido] [bit] not null default 0,
    [ConcatenarReferenciaDescricaoProdutos] [bit] not null default 0,
    [UtilizaPrazoEnvioEstoqueMinimo] [bit] not null default 0,
    [FormulaEstoqueDisponivel] [nvarchar](max) null,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceCategorias]') is null create table [dbo].[TAB_EcommerceCategorias] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [CodProdutosGrupos] [int] null,
    [CodCategoriaPai] [int] null,
    [Descricao] [nvarchar](max) null,
    [Nivel] [nvarchar](max) null,
    [NivelPosicao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceDestaques]') is null create table [dbo].[TAB_EcommerceDestaques] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodEcommerce] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerceEmpresasEstoquePortal]') is null create table [dbo].[TAB_ECommerceEmpresasEstoquePortal] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodECommerce] [int] not null default 0,
    [IntegrarEstoque] [bit] not null default 0,
    [IntegrarPedidos] [bit] not null default 0,
    [IntegrarFinanceiro] [bit] not null default 0,
    [IntegrarSaldoGraos] [bit] not null default 0,
    [IntegrarInformeRendimentos] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceFormasPagamento]') is null create table [dbo].[TAB_EcommerceFormasPagamento] (
    [Cod] [int] not null identity,
    [CodBandeirasCartao] [int] null,
    [CodEcommerce] [int] not null default 0,
    [CodBancos] [int] null,
    [IdFormaPagamentoEcommerce] [int] null,
    [DescricaoFormaPagamentoEcommerce] [nvarchar](max) null,
    [FormaPagamento] [tinyint] not null default 0,
    [IntevaloDias] [int] not null default 0,
    [CodMeioPagamento] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerceFuncionarios]') is null create table [dbo].[TAB_ECommerceFuncionarios] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [IntegracaoID] [nvarchar](max) null,
    [CodFuncionarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerceNaturezaOperacao]') is null create table [dbo].[TAB_ECommerceNaturezaOperacao] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [IntegracaoID] [nvarchar](max) null,
    [CodNaturezaOperacao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerceProdutosDisponivel]') is null create table [dbo].[TAB_ECommerceProdutosDisponivel] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    [DataUltimaAlteracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerceProdutosPrecosTipos]') is null create table [dbo].[TAB_ECommerceProdutosPrecosTipos] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [IntegracaoID] [nvarchar](max) null,
    [CodProdutosPrecosTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceStatus]') is null create table [dbo].[TAB_EcommerceStatus] (
    [Cod] [int] not null identity,
    [CodPreVendaStatus] [int] null,
    [CodECommerce] [int] not null default 0,
    [CodPedidosStatus] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceStatusAtualizacao]') is null create table [dbo].[TAB_EcommerceStatusAtualizacao] (
    [Cod] [int] not null identity,
    [CodEcommerce] [int] not null default 0,
    [CodStatusERP] [int] not null default 0,
    [CodStatusEcommerce] [int] not null default 0,
    [StatusEcommerce] [nvarchar](max) null,
    [TipoAtualizacaoDocumento] [tinyint] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceStatusCancelamento]') is null create table [dbo].[TAB_EcommerceStatusCancelamento] (
    [Cod] [int] not null identity,
    [CodEcommerce] [int] not null default 0,
    [IdStatusEcommerceCancelamento] [int] not null default 0,
    [DescricaoStatusEcommerce] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EcommerceStatusIntegracao]') is null create table [dbo].[TAB_EcommerceStatusIntegracao] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [StatusSistema] [nvarchar](max) null,
    [StatusIntegracao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ECommerceUsuariosTeste]') is null create table [dbo].[TAB_ECommerceUsuariosTeste] (
    [Cod] [int] not null identity,
    [CodECommerce] [int] not null default 0,
    [Usuario] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDContribuicoesExclusaoBaseCooperativa]') is null create table [dbo].[TAB_EFDContribuicoesExclusaoBaseCooperativa] (
    [Cod] [int] not null identity,
    [CodEmpresasMatriz] [int] null,
    [Tipo] [tinyint] not null default 0,
    [CodigoContribuicao] [tinyint] not null default 0,
    [AnoMes] [int] not null default 0,
    [ValorExclusaoGeral] [money] null,
    [ValorExclusaoEspecifico] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDContribuicoesM110M510]') is null create table [dbo].[TAB_EFDContribuicoesM110M510] (
    [Cod] [int] not null identity,
    [CodEmpresasMatriz] [int] null,
    [Tipo] [tinyint] not null default 0,
    [AnoMes] [int] not null default 0,
    [IndicadorAjuste] [tinyint] not null default 0,
    [CodigoCredito] [int] not null default 0,
    [CodigoAjuste] [nvarchar](2) null,
    [NumeroDocumento] [nvarchar](20) null,
    [DescricaoAjuste] [nvarchar](50) null,
    [DataReferencia] [datetime] null,
    [Valor] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDContribuicoesM220M620]') is null create table [dbo].[TAB_EFDContribuicoesM220M620] (
    [Cod] [int] not null identity,
    [CodEmpresasMatriz] [int] null,
    [Tipo] [tinyint] not null default 0,
    [AnoMes] [int] not null default 0,
    [CodigoContribuicao] [tinyint] not null default 0,
    [IndicadorAjuste] [tinyint] not null default 0,
    [CodigoAjuste] [nvarchar](2) null,
    [NumeroDocumento] [nvarchar](20) null,
    [DescricaoAjuste] [nvarchar](50) null,
    [DataReferencia] [datetime] null,
    [Valor] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDContribuicoesM350]') is null create table [dbo].[TAB_EFDContribuicoesM350] (
    [Cod] [int] not null identity,
    [CodEmpresasMatriz] [int] null,
    [AnoMes] [int] not null default 0,
    [ValorTotalFolhaSalario] [money] null,
    [ValorTotalExclusaoBaseCalculo] [money] null,
    [ValorTotalBaseCalculo] [money] null,
    [AliquotaPIS] [money] null,
    [ValorTotalContribuicaoFolhaSalario] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDContribuicoesSaldosCreditos]') is null create table [dbo].[TAB_EFDContribuicoesSaldosCreditos] (
    [Cod] [int] not null identity,
    [CodEmpresasMatriz] [int] null,
    [AnoMes] [int] not null default 0,
    [Tipo] [tinyint] not null default 0,
    [CodigoCredito] [int] not null default 0,
    [ValorCredito] [money] null,
    [ValorCreditoUsado] [money] null,
    [ValorCreditoUsadoAnterior] [money] null,
    [ValorUsado] [money] null,
    [GeradoPelaApuracao] [bit] not null default 0,
    [DataAlteracao] [datetime] not null,
    [CodUsuariosAlteracao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDContribuicoesSaldosValoresRetidosFonte]') is null create table [dbo].[TAB_EFDContribuicoesSaldosValoresRetidosFonte] (
    [Cod] [int] not null identity,
    [CodEmpresasMatriz] [int] null,
    [AnoMes] [int] not null default 0,
    [Tipo] [tinyint] not null default 0,
    [IndicadorNaturezaRetencao] [nvarchar](max) null,
    [ValorTotalRetencao] [money] null,
    [ValorRetencaoDeduzida] [money] null,
    [ValorRetencaoPedidoRestituicao] [money] null,
    [ValorRetencaoDeclaracaoCompensacao] [money] null,
    [ValorSaldoRetencao] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EFDICMS_1601]') is null create table [dbo].[TAB_EFDICMS_1601] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [AnoMes] [int] not null default 0,
    [CodClientesPagamento] [int] not null default 0,
    [CodClientesIntermediador] [int] null,
    [ValorBrutoVendas] [money] null,
    [ValorBrutoPrestacaoServico] [money] null,
    [ValorTotalOutros] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Embalagens]') is null create table [dbo].[TAB_Embalagens] (
    [Cod] [int] not null identity,
    [Tipo] [tinyint] null,
    [Quantidade] [decimal](18, 2) null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Empresas]') is null create table [dbo].[TAB_Empresas] (
    [MensagemOrdemEntrega] [nvarchar](max) null,
    [Cod] [int] not null identity,
    [TipoAmbienteSISDEV] [tinyint] not null default 0,
    [HashAcessoSISDEV] [nvarchar](max) null,
    [TipoAmbienteSIGEN] [tinyint] not null default 0,
    [UsuarioResponsavelLegalSIGEN] [nvarchar](max) null,
    [SenhaResponsavelLegalSIGEN] [nvarchar](max) null,
    [TipoAmbienteSIDAGO] [tinyint] not null default 0,
    [ChaveSIDAGO] [nvarchar](max) null,
    [InscricaoMunicipal] [nvarchar](max) null,
    [CNAE] [nvarchar](max) null,
    [TipoAtividade] [nvarchar](max) null,
    [Responsavel] [nvarchar](max) null,
    [DataInicioEnvioArquivosPAF] [datetime] null,
    [CodProdutosPrecosTiposMinimo] [int] null,
    [EspeciePadraoTransportador] [nvarchar](max) null,
    [CertificadoDigitalBytes] [varbinary](max) null,
    [CodMatriz] [int] null,
    [IRRF] [money] null,
    [ISSQN] [money] null,
    [AliquotaPIS] [money] null,
    [AliquotaCOFINS] [money] null,
    [AliquotaPISRetencao] [decimal](4, 2) null,
    [AliquotaCOFINSRetencao] [decimal](4, 2) null,
    [AliquotaSimplesNacional] [money] null,
    [INSS] [money] null,
    [TaxaUPF] [decimal](8, 5) null,
    [AliquotaCSLL] [money] null,
    [PercentualParticipacaoExploracaoImovel] [decimal](5, 2) null,
    [CodigoAjusteApuracaoDebitoFCPICMS] [nvarchar](8) null,
    [Ativo] [bit] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Bairro] [nvarchar](max) null,
    [CEP] [nvarchar](max) null,
    [CNPJ] [nvarchar](max) null,
    [Email] [nvarchar](max) null,
    [Endereco] [nvarchar](max) null,
    [EnderecoNr] [nvarchar](max) null,
    [RazaoSocial] [nvarchar](max) null,
    [SenhaCertificadoDigital] [nvarchar](max) null,
    [Telefone] [nvarchar](max) null,
    [CodCidades] [int] null,
    [CPF] [nvarchar](max) null,
    [NumeroCAEPF] [nvarchar](max) null,
    [TipoPessoa] [bit] null,
    [Contador] [nvarchar](max) null,
    [CPFContador] [nvarchar](max) null,
    [TelefoneContador] [nvarchar](max) null,
    [EmailContador] [nvarchar](max) null,
    [TipoAmbienteReinf] [tinyint] null,
    [ClassificacaoTributariaReinf] [tinyint] null,
    [ObrigatoriedadeECD] [bit] null,
    [DesoneracaoFolhaPagamentoReinf] [bit] null,
    [SituacaoPessoaJuridicaReinf] [tinyint] null,
    [MesAnoObrigatoriedadeReinf] [nvarchar](max) null,
    [UsarCertificadoMatrizReinf] [bit] not null default 0,
    [DiminuirICMSProprioNotaFiscalEntradaCustoProdutos] [tinyint] null,
    [DiminuirPisCofinsNotaFiscalEntradaCustoProdutos] [tinyint] null,
    [DiminuirPisCofinsCTECustoProdutos] [tinyint] null,
    [DiminuirICMSCTECustoProdutos] [bit] null,
    [NaoSomarIPICustoProduto] [tinyint] null,
    [NaoSomarICMSSTCustoProduto] [bit] null,
    [NaoSomarDiminuirICMSSTCustoProduto] [bit] null,
    [NCMsNaoSomarDiminuirICMSSTCustoProduto] [nvarchar](max) null,
    [TokenAcessoVExpenses] [nvarchar](max) null,
    [AbreviaturaEmpresa] [nvarchar](max) null,
    [InscricaoEstadual] [nvarchar](max) null,
    [ContribuinteIPI] [tinyint] null,
    [OptanteROTST] [bit] null,
    [CRT] [tinyint] null,
    [IncluirFreteBaseCalculoPisCofins] [tinyint] null,
    [IncluirIPIBaseCalculoPisCofins] [tinyint] null,
    [IncluirDespesasAcessoriasBaseCalculoPISCofins] [bit] not null default 0,
    [NaoIncluirValorFreteBaseICMS] [tinyint] null,
    [DiminuirValorICMSBaseCalculoPisCofinsEntrada] [bit] null,
    [DiminuirValorICMSBaseCalculoPisCofinsSaida] [bit] null,
    [DiminuirFCPIcmsBaseCalculoPisCofinsSaida] [bit] null,
    [ValorIRRFDispensadoRetencao] [decimal](18, 2) null,
    [ValorPisCofinsCSLLDispensadoRetencao] [decimal](18, 2) null,
    [TipoAmbienteNFE] [tinyint] null,
    [UltimoNSUConsultaNotasDestinadas] [int] null,
    [DataUltimaConsultaNotasDestinadas] [datetime] null,
    [DataHoraUltimoConsumoIndevido] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EmpresasAutorizadosDownloadDocumentosEletronicos]') is null create table [dbo].[TAB_EmpresasAutorizadosDownloadDocumentosEletronicos] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural]') is null create table [dbo].[TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural] (
    [Cod] [int] not null identity,
    [PercentualParticipacao] [decimal](5, 2) null,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EmpresasInscricoesST]') is null create table [dbo].[TAB_EmpresasInscricoesST] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [InscricaoEstadualST] [nvarchar](max) null,
    [UF] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EmpresasNaturezaOperacao]') is null create table [dbo].[TAB_EmpresasNaturezaOperacao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodNaturezaOperacao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Erros]') is null create table [dbo].[TAB_Erros] (
    [Cod] [bigint] not null identity,
    [Descricao] [nvarchar](max) null,
    [StackTrace] [nvarchar](max) null,
    [Data] [datetime] not null,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EspeciesSementes]') is null create table [dbo].[TAB_EspeciesSementes] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [NomeCientifico] [nvarchar](max) null,
    [AreaMaximaBasica] [decimal](18, 2) null,
    [AreaMaximaC1] [decimal](18, 2) null,
    [AreaMaximaC2] [decimal](18, 2) null,
    [AreaMaximaS1S2] [decimal](18, 2) null,
    [CodCulturasTipos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EtiquetasImpressao]') is null create table [dbo].[TAB_EtiquetasImpressao] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodEtiquetasImpressoras] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EtiquetasImpressoras]') is null create table [dbo].[TAB_EtiquetasImpressoras] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EtiquetasLayouts]') is null create table [dbo].[TAB_EtiquetasLayouts] (
    [Cod] [int] not null identity,
    [Altura] [decimal](5, 2) null,
    [Largura] [decimal](5, 2) null,
    [MargemBase] [decimal](4, 2) null,
    [MargemEsquerda] [decimal](4, 2) null,
    [EspacamentoHorizontal] [decimal](4, 2) null,
    [EspacamentoVertical] [decimal](4, 2) null,
    [FolhaLargura] [decimal](5, 2) null,
    [FolhaAltura] [decimal](5, 2) null,
    [CodObjetosConfiguracao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_EtiquetasLayoutsConfiguracoes]') is null create table [dbo].[TAB_EtiquetasLayoutsConfiguracoes] (
    [Cod] [int] not null identity,
    [PosicaoVertical] [decimal](5, 2) null,
    [PosicaoHorizontal] [decimal](5, 2) null,
    [ImagemAltura] [decimal](5, 2) null,
    [ImagemLargura] [decimal](5, 2) null,
    [LinhaAltura] [decimal](5, 2) null,
    [LinhaLargura] [decimal](5, 2) null,
    [CodEtiquetasLayouts] [int] not null default 0,
    [CodConfiguradorCodigoBarrasEtiquetas] [int] null,
    [CodObjetosConfiguracaoCheckList] [int] null,
    [CodObjetosConfiguracaoCampos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Expedicao]') is null create table [dbo].[TAB_Expedicao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [Data] [datetime] null,
    [CodUsuarioCriacao] [int] null,
    [CodExpedicaoStatus] [int] null,
    [TipoFrete] [int] null,
    [CodTransportador] [int] null,
    [PlacaTransportador] [nvarchar](max) null,
    [UFTransportador] [nvarchar](max) null,
    [DataSaida] [datetime] null,
    [HoraSaida] [nvarchar](max) null,
    [CodClientesVeiculos] [int] null,
    [DataFechamento] [datetime] null,
    [MensagemNota] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [CodFuncionarios] [int] null,
    [TipoExpedicao] [int] not null default 0,
    [CodPedidosStatusLogistica] [int] null,
    [CodRotas] [int] null,
    [Identificacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ExpedicaoCanhotos]') is null create table [dbo].[TAB_ExpedicaoCanhotos] (
    [Cod] [int] not null identity,
    [CodExpedicao] [int] not null default 0,
    [NomeArquivo] [nvarchar](max) null,
    [ArquivoBytes] [varbinary](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ExpedicaoItens]') is null create table [dbo].[TAB_ExpedicaoItens] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [QuantidadeSeparada] [money] null,
    [CodExpedicao] [int] not null default 0,
    [CodFase] [int] not null default 0,
    [CodPedidos] [int] not null default 0,
    [CodSubFase] [int] not null default 0,
    [ItemPedido] [int] null,
    [CodProdutos] [int] not null default 0,
    [CodPavimento] [int] not null default 0,
    [IntegradaFusion] [bit] null,
    [CodNotas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ExpedicaoStatus]') is null create table [dbo].[TAB_ExpedicaoStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [StatusPadraoFaturamento] [bit] null,
    [BloquearAlteracaoExpedicao] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FiltrosParametrosPersonalizados]') is null create table [dbo].[TAB_FiltrosParametrosPersonalizados] (
    [Cod] [int] not null identity,
    [CodGeradorRelatoriosVersoes] [int] null,
    [CodIndicadoresNewDashboards] [int] null,
    [CodUsuarios] [int] null,
    [Componente] [int] not null default 0,
    [ConsultaSQLComponentePersonalizado] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [PermiteMultiplaSelecaoItens] [bit] not null default 0,
    [Nome] [nvarchar](max) null,
    [ConsultaSQLParametro] [nvarchar](max) null,
    [Opcional] [bit] not null default 0,
    [Obrigatorio] [bit] not null default 0,
    [Operacao] [int] null,
    [Ordem] [int] not null default 0,
    [TipoCampo] [int] null,
    [TipoComponente] [int] null,
    [TipoParametro] [int] null,
    [SolicitarParametroEmTela] [int] not null default 0,
    [TipoRegistro] [int] not null default 0,
    [Origem] [int] not null default 0,
    [CarregarInscricoesCliente] [bit] null,
    [CarregarGrupoEconomicoCliente] [bit] null,
    [TAB_Usuarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FiltrosParametrosPersonalizadosItens]') is null create table [dbo].[TAB_FiltrosParametrosPersonalizadosItens] (
    [Cod] [int] not null identity,
    [CodFiltrosParametrosPersonalizados] [int] null,
    [Descricao] [nvarchar](max) null,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroAdiantamentos]') is null create table [dbo].[TAB_FinanceiroAdiantamentos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroAdiantamentosConfiguracoes]') is null create table [dbo].[TAB_FinanceiroAdiantamentosConfiguracoes] (
    [Cod] [int] not null identity,
    [TipoOperacao] [int] not null default 0,
    [TipoPedido] [int] null,
    [CodFormasPagamento] [int] not null default 0,
    [DiasAteVencimento] [int] not null default 0,
    [CodSubCentrosCusto] [int] null,
    [CodFinanceiroTipoDocumentos] [int] not null default 0,
    [CodFinanceiroTipoDocumentosFormaPagamento] [int] not null default 0,
    [CodCentrosCusto] [int] null,
    [CodFinanceiroTitulosSituacao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroAdiantamentosFormasPagamento]') is null create table [dbo].[TAB_FinanceiroAdiantamentosFormasPagamento] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodFinanceiroAdiantamentos] [int] not null default 0,
    [Tipo] [smallint] not null default 0,
    [Data] [datetime] not null,
    [Valor] [decimal](15, 2) not null default 0,
    [CodBancos] [int] null,
    [CodBandeirasCartao] [int] null,
    [TransacaoTEF] [bit] null,
    [TEFConfirmado] [bit] null,
    [NSUCartao] [nvarchar](max) null,
    [IDTransacaoCartao] [nvarchar](max) null,
    [CodigoFinalizacaoTransacaoCartao] [nvarchar](max) null,
    [TEFRedeAdquirente] [nvarchar](max) null,
    [TEFDataTransacao] [datetime] null,
    [TEFHoraTransacao] [nvarchar](max) null,
    [IDTransacaoPix] [nvarchar](max) null,
    [PixConfirmado] [bit] null,
    [PixCopiaCola] [nvarchar](max) null,
    [DataExpiracaoPix] [datetime] null,
    [CodPedidosFormasPagamento] [int] null,
    [CodPreVendaFormasPagamento] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixa]') is null create table [dbo].[TAB_FinanceiroBancosCaixa] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [IntermediadorPagamentoTaxaTransferencia] [decimal](5, 2) null,
    [CodPlanoContas] [int] null,
    [CodBancos] [int] null,
    [CodHistoricos] [int] null,
    [Data] [datetime] null,
    [Tipo] [bit] null,
    [Numero] [nvarchar](max) null,
    [Historico] [nvarchar](max) null,
    [CodFinanceiroTitulosPagamentos] [int] null,
    [IntermediadorPagamentoIDTransacao] [int] null,
    [CodEmpresas] [int] not null default 0,
    [CodNotas] [int] null,
    [ValorAdicionalBaixaTitulos] [tinyint] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaArquivos]') is null create table [dbo].[TAB_FinanceiroBancosCaixaArquivos] (
    [Cod] [int] not null identity,
    [CodFinanceiroBancosCaixa] [int] null,
    [CodUsuarios] [int] null,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaCego]') is null create table [dbo].[TAB_FinanceiroBancosCaixaCego] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodFinanceiroBancosCaixaFechamento] [int] not null default 0,
    [CodBancos] [int] not null default 0,
    [CodEmpresas] [int] not null default 0,
    [ValorDinheiro] [decimal](15, 2) not null default 0,
    [ValorCheque] [decimal](15, 2) not null default 0,
    [ValorCartaoCredito] [decimal](15, 2) not null default 0,
    [ValorCartaoDebito] [decimal](15, 2) not null default 0,
    [ValorBoleto] [decimal](15, 2) not null default 0,
    [ValorAPrazo] [decimal](15, 2) not null default 0,
    [ValorPix] [decimal](15, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaCentrosCusto]') is null create table [dbo].[TAB_FinanceiroBancosCaixaCentrosCusto] (
    [Cod] [int] not null identity,
    [CodCentrosCusto] [int] null,
    [CodSubCentrosCusto] [int] null,
    [CodFinanceiroBancosCaixa] [int] null,
    [Valor] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaExtratos]') is null create table [dbo].[TAB_FinanceiroBancosCaixaExtratos] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [CodBancos] [int] null,
    [Data] [datetime] null,
    [Documento] [nvarchar](max) null,
    [Historico] [nvarchar](max) null,
    [IntermediadorPagamentoIDTransacao] [int] null,
    [IgnorarLancamentosAutomaticos] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaExtratosConciliacao]') is null create table [dbo].[TAB_FinanceiroBancosCaixaExtratosConciliacao] (
    [Cod] [int] not null identity,
    [CodFinanceiroBancosCaixa] [int] not null default 0,
    [CodFinanceiroBancosCaixaExtratos] [int] not null default 0,
    [LancamentoAutomatico] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaExtratosConfig]') is null create table [dbo].[TAB_FinanceiroBancosCaixaExtratosConfig] (
    [Cod] [int] not null identity,
    [CodBancos] [int] not null default 0,
    [HistoricoExtrato] [nvarchar](max) null,
    [CodPlanoContas] [int] not null default 0,
    [CodCentrosCusto] [int] not null default 0,
    [CodSubCentrosCusto] [int] not null default 0,
    [Historico] [nvarchar](max) null,
    [Documento] [nvarchar](max) null,
    [DataInicial] [nvarchar](max) null,
    [DataFinal] [nvarchar](max) null,
    [ValorInicial] [money] not null default 0,
    [ValorFinal] [money] not null default 0,
    [CodHistoricos] [int] not null default 0,
    [TipoDocumentoLivroCaixaDigitalProdutorRural] [tinyint] null,
    [DataLancamentoExtrato] [int] null,
    [TipoLancamento] [int] not null default 0,
    [CodBancoTransferencia] [int] null,
    [CodCentrosCustoDestino] [int] null,
    [CodSubCentrosCustoDestino] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos]') is null create table [dbo].[TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos] (
    [Cod] [int] not null identity,
    [CodBancos] [int] not null default 0,
    [Documento] [nvarchar](max) null,
    [DataInicial] [datetime] null,
    [DataFinal] [datetime] null,
    [ValorInicial] [money] null,
    [ValorFinal] [money] null,
    [Historico] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaFechamento]') is null create table [dbo].[TAB_FinanceiroBancosCaixaFechamento] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodBancos] [int] not null default 0,
    [CodUsuariosCriacao] [int] not null default 0,
    [Status] [int] not null default 0,
    [IDGuid] [uniqueidentifier] null,
    [DataAbertura] [date] null,
    [HoraAbertura] [nvarchar](5) null,
    [DataFechamento] [date] null,
    [HoraFechamento] [nvarchar](5) null,
    [DataCriacao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroBancosCaixaFechamentoLancamento]') is null create table [dbo].[TAB_FinanceiroBancosCaixaFechamentoLancamento] (
    [Cod] [int] not null identity,
    [CodFinanceiroBancosCaixaFechamento] [int] not null default 0,
    [TipoSangriaSuprimento] [bit] not null default 0,
    [Data] [datetime] not null,
    [Hora] [nvarchar](max) null,
    [Valor] [decimal](15, 2) not null default 0,
    [Observacao] [nvarchar](max) null,
    [TipoLancamento] [tinyint] null,
    [TAB_FinanceiroBancosCaixaFechamento_Cod] [int] null,
    [IDGuid] [uniqueidentifier] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroDre]') is null create table [dbo].[TAB_FinanceiroDre] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroDreItens]') is null create table [dbo].[TAB_FinanceiroDreItens] (
    [Cod] [int] not null identity,
    [CodFinanceiroDre] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroIntegracoesBancosArquivos]') is null create table [dbo].[TAB_FinanceiroIntegracoesBancosArquivos] (
    [Cod] [int] not null identity,
    [CodBancos] [int] not null default 0,
    [Arquivo] [varbinary](max) null,
    [DataImportacao] [datetime] not null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroOcorrencias]') is null create table [dbo].[TAB_FinanceiroOcorrencias] (
    [Cod] [int] not null identity,
    [CodBancos] [int] null,
    [CodFinanceiroTitulos] [int] null,
    [CodigoBarras] [nvarchar](max) null,
    [NossoNumero] [nvarchar](50) null,
    [IDTransacaoPix] [nvarchar](100) null,
    [Ocorrencia] [nvarchar](max) null,
    [Data] [datetime] null,
    primary key ([Cod])
);
if not exists (select 1 from sys.indexes where name = N'IDX_NossoNumero' and object_id = object_id(N'[dbo].[TAB_FinanceiroOcorrencias]')) create index [IDX_NossoNumero] on [dbo].[TAB_FinanceiroOcorrencias] ([NossoNumero]);
if object_id(N'[dbo].[TAB_FinanceiroRecibosPagamentosCartao]') is null create table [dbo].[TAB_FinanceiroRecibosPagamentosCartao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [CodBandeirasCartao] [int] null,
    [Tipo] [tinyint] not null default 0,
    [Valor] [decimal](19, 4) not null default 0,
    [ValorPagamento] [decimal](18, 2) null,
    [Sequencia] [tinyint] null,
    [DataVencimento] [datetime] null,
    [TotalParcelasCartao] [tinyint] not null default 0,
    [ValorTotalParcelamento] [decimal](18, 2) not null default 0,
    [ParcelaCartao] [tinyint] not null default 0,
    [DescricaoTipoCartao] [nvarchar](max) null,
    [ObservacaoHistorico] [nvarchar](max) null,
    [DescricaoBandeira] [nvarchar](max) null,
    [TransacaoTEF] [bit] null,
    [TransacaoPOS] [bit] null,
    [TEFConfirmado] [bit] null,
    [IDTransacaoCartao] [nvarchar](max) null,
    [NSUCartao] [nvarchar](max) null,
    [CodigoFinalizacaoTransacaoCartao] [nvarchar](max) null,
    [TEFRedeAdquirente] [nvarchar](max) null,
    [TEFDataTransacao] [datetime] null,
    [TEFHoraTransacao] [nvarchar](max) null,
    [TEFComprovanteCartaoCliente] [nvarchar](max) null,
    [TEFComprovanteCartaoEstabelecimento] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTipoDocumentos]') is null create table [dbo].[TAB_FinanceiroTipoDocumentos] (
    [Cod] [int] not null identity,
    [TipoLancamento] [varchar](1) null,
    [Tipo1] [varchar](1) null,
    [CodPlanoContas1] [int] null,
    [CodPlanoContas1CP] [int] null,
    [CodPlanoContas7] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulos]') is null create table [dbo].[TAB_FinanceiroTitulos] (
    [Cod] [int] not null identity,
    [ComissaoVendedor] [money] null,
    [ComissaoVendedorAuxiliar] [money] null,
    [DescontoAntecipacao] [money] null,
    [DescontoPontualidade] [money] null,
    [DescontoPontualidadePercentual] [money] null,
    [DescontoPontualidadeValor] [money] null,
    [DescontoValorRenegociacao] [money] null,
    [Multa] [money] null,
    [Taxa] [money] null,
    [Valor] [money] null,
    [ValorAdicional] [money] null,
    [ValorTaxaCartao] [money] null,
    [ValorPago] [money] null,
    [CodComexProcessosFinanceiroDespesas] [int] null,
    [CodEmpresas] [int] null,
    [CodConhecimentosTransporteOS] [int] null,
    [CodBandeirasCartao] [int] null,
    [CodFinanceiroAdiantamentosFormasPagamento] [int] null,
    [CodClientes] [int] null,
    [CodConhecimentosTransporte] [int] null,
    [CodFinanceiroTitulosSituacao] [int] null,
    [CodComexProcessosFinanceiroPagamentosRecebimentos] [int] null,
    [CodNotas] [int] null,
    [CodComexProcessos] [int] null,
    [Adiantamento] [int] null,
    [ArquivoBoletoPDF] [nvarchar](max) null,
    [Boleto] [tinyint] null,
    [BoletoAbatimento] [decimal](19, 4) null,
    [BoletoCarteira] [nvarchar](max) null,
    [BoletoDataGeracao] [datetime] null,
    [BoletoGeradoAPI] [bit] null,
    [BoletoJurosMora] [decimal](19, 4) null,
    [BoletoMulta] [decimal](19, 4) null,
    [BoletoNumeroAgrupamento] [nvarchar](max) null,
    [BoletoProtesto] [tinyint] null,
    [CodBancos] [int] null,
    [CodClientesAvalista] [int] null,
    [CodContratosGraos] [int] null,
    [CodContratosGraosCPR] [int] null,
    [CodContratosGraosCPRBaixas] [int] null,
    [CodFinanceiroAdiantamentos] [int] null,
    [CodFinanceiroTipoDocumentos] [int] null,
    [CodHistoricos] [int] null,
    [CodigoBarras] [nvarchar](max) null,
    [CodNaturezaOperacao] [int] null,
    [CodPlanoContas] [int] null,
    [CodPlanoContasTaxaCartao] [int] null,
    [CodUsuarios] [int] null,
    [CodUsuariosCriacao] [int] null,
    [CodVendedores] [int] null,
    [CodVendedoresAuxiliar] [int] null,
    [DataAlteracao] [datetime] null,
    [DataCriacao] [datetime] null,
    [DataEmissao] [datetime] null,
    [DataPagamento] [datetime] null,
    [DataProgramacao] [datetime] null,
    [DataVencimento] [datetime] null,
    [DCAgencia] [nvarchar](max) null,
    [DCCOnta] [nvarchar](max) null,
    [DCDataGeracao] [datetime] null,
    [DebitoConta] [bit] null,
    [EmailEnviado] [bit] null,
    [EmailRecebido] [bit] null,
    [EnviadoBanco] [tinyint] null,
    [FormaLancamento] [int] null,
    [FormaPagamento] [nvarchar](max) null,
    [FormatoPagamento] [int] null,
    [IDCartao] [nvarchar](max) null,
    [IDTransacaoCartao] [nvarchar](max) null,
    [IDTransacaoPix] [nvarchar](100) null,
    [IntegradoConciliadorasCartoes] [bit] not null default 0,
    [LinhaDigitavel] [nvarchar](max) null,
    [MensagemErroEnvioEmail] [nvarchar](max) null,
    [MetodoControleTaxaCartoes] [bit] null,
    [NossoNumero] [nvarchar](50) null,
    [NSUCartao] [nvarchar](max) null,
    [Numero] [nvarchar](max) null,
    [NumeroControleOrigem] [nvarchar](max) null,
    [ObservacaoHistorico] [nvarchar](max) null,
    [ParcelaCartao] [tinyint] null,
    [PixPagamento] [nvarchar](max) null,
    [Registro] [nvarchar](max) null,
    [Sequencia] [int] null,
    [TaxaBancaria] [decimal](18, 2) null,
    [Tipo] [nvarchar](max) null,
    [TipoCartao] [int] null,
    [TipoChavePIX] [int] null,
    [TipoCodigoBarrasPagamento] [int] null,
    [TipoDocumentoLivroCaixaDigitalProdutorRural] [tinyint] null,
    [TotalParcelasCartao] [tinyint] null,
    primary key ([Cod])
);
if not exists (select 1 from sys.indexes where name = N'IDX_CodBancosNossoNumero' and object_id = object_id(N'[dbo].[TAB_FinanceiroTitulos]')) create index [IDX_CodBancosNossoNumero] on [dbo].[TAB_FinanceiroTitulos] ([CodBancos], [NossoNumero]);
if object_id(N'[dbo].[TAB_FinanceiroTitulosArquivos]') is null create table [dbo].[TAB_FinanceiroTitulosArquivos] (
    [Cod] [int] not null identity,
    [CodFinanceiroTitulos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosCentrosCusto]') is null create table [dbo].[TAB_FinanceiroTitulosCentrosCusto] (
    [Cod] [int] not null identity,
    [CodFinanceiroTitulos] [int] not null default 0,
    [CodCentrosCusto] [int] not null default 0,
    [Valor] [money] not null default 0,
    [CodSubCentrosCusto] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosCobranca]') is null create table [dbo].[TAB_FinanceiroTitulosCobranca] (
    [Cod] [int] not null identity,
    [Data] [datetime] null,
    [Texto] [nvarchar](max) null,
    [CodFinanceiroTitulos] [int] not null default 0,
    [CodUsuariosCriacao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosCobrancasRetornos]') is null create table [dbo].[TAB_FinanceiroTitulosCobrancasRetornos] (
    [Cod] [int] not null identity,
    [Valor] [decimal](15, 4) not null default 0,
    [ValorPago] [decimal](15, 4) not null default 0,
    [ValorRecebido] [decimal](15, 4) not null default 0,
    [ValorRecebidoTitulo] [decimal](15, 4) not null default 0,
    [ValorTitulo] [decimal](15, 4) not null default 0,
    [Juros] [decimal](15, 4) not null default 0,
    [Multa] [decimal](15, 4) not null default 0,
    [Desconto] [decimal](15, 4) not null default 0,
    [ValorTarifa] [decimal](15, 4) not null default 0,
    [Cliente] [nvarchar](120) null,
    [OcorrenciaCodigoRetorno] [nvarchar](10) null,
    [OcorrenciaCodigoMotivo] [nvarchar](10) null,
    [Numero] [nvarchar](20) null,
    [IDTransacaoPix] [nvarchar](100) null,
    [TipoRetorno] [nvarchar](200) null,
    [NossoNumero] [nvarchar](20) null,
    [CodBancos] [int] not null default 0,
    [CodFinanceiroTitulos] [int] null,
    [Baixa] [bit] not null default 0,
    [DataCredito] [datetime] null,
    [DataEmissao] [datetime] null,
    [DataImportacao] [datetime] not null,
    [DataOcorrencia] [datetime] null,
    [DataPagamento] [datetime] null,
    [DataPagamentoBoleto] [datetime] null,
    [DataTarifa] [datetime] null,
    [DataVencimento] [datetime] null,
    [IDGuid] [uniqueidentifier] not null,
    [IntermediadorPagamentoIDTransacao] [int] null,
    [Layout] [int] not null default 0,
    [NomeArquivo] [nvarchar](max) null,
    [NumeroBancoArquivo] [int] not null default 0,
    [Tarifa] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosECommerce]') is null create table [dbo].[TAB_FinanceiroTitulosECommerce] (
    [Cod] [int] not null identity,
    [CodFinanceiroTitulos] [int] not null default 0,
    [CodECommerce] [int] not null default 0,
    [CodigoTituloIntegracao] [nvarchar](max) null,
    [ErroIntegracao] [nvarchar](1000) null,
    [DataIntegracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosPagamentos]') is null create table [dbo].[TAB_FinanceiroTitulosPagamentos] (
    [Cod] [int] not null identity,
    [CodBancos] [int] null,
    [CodFinanceiroTitulos] [int] null,
    [Data] [datetime] null,
    [DataCriacao] [datetime] null,
    [Desconto] [money] null,
    [Devolucao] [money] null,
    [Historico] [nvarchar](max) null,
    [Juros] [money] null,
    [Valor] [money] null,
    [CodNotas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosPagamentosRetornos]') is null create table [dbo].[TAB_FinanceiroTitulosPagamentosRetornos] (
    [Cod] [int] not null identity,
    [ValorPago] [decimal](15, 4) null,
    [ValorTitulo] [decimal](15, 4) null,
    [CodigoBarras] [nvarchar](100) null,
    [Numero] [nvarchar](20) null,
    [OcorrenciaCodigoMotivo] [nvarchar](10) null,
    [CodBancos] [int] not null default 0,
    [CodFinanceiroTitulos] [int] null,
    [DataOcorrencia] [datetime] null,
    [DataPagamento] [datetime] not null,
    [DataVencimento] [datetime] not null,
    [IDGuid] [uniqueidentifier] not null,
    [NomeArquivo] [nvarchar](max) null,
    [NumeroBancoArquivo] [int] not null default 0,
    [TipoRetorno] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosRenegociacaoTitulos]') is null create table [dbo].[TAB_FinanceiroTitulosRenegociacaoTitulos] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FinanceiroTitulosSituacao]') is null create table [dbo].[TAB_FinanceiroTitulosSituacao] (
    [Tipo] [int] null,
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Abreviatura] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Funcionarios]') is null create table [dbo].[TAB_Funcionarios] (
    [Cod] [int] not null identity,
    [CodFuncionarios] [int] null,
    [CPF] [nvarchar](max) null,
    [CodEmpresas] [int] null,
    [CodSetores] [int] null,
    [Descricao] [nvarchar](max) null,
    [DescricaoReduzida] [nvarchar](max) null,
    [Cargo] [nvarchar](max) null,
    [Ativo] [bit] null,
    [CodCidades] [int] null,
    [CEP] [nvarchar](max) null,
    [DataNascimento] [datetime] null,
    [DataUltimaAlteracao] [datetime] null,
    [CodCentrosCusto] [int] null,
    [CodSubCentrosCusto] [int] null,
    [CodTipologia] [int] null,
    [NaoRealizaVendas] [tinyint] null,
    [Telefone] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FuncionariosFlex]') is null create table [dbo].[TAB_FuncionariosFlex] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FuncionariosGerentesAuxiliares]') is null create table [dbo].[TAB_FuncionariosGerentesAuxiliares] (
    [Cod] [int] not null identity,
    [CodFuncionarios] [int] not null default 0,
    [CodFuncionariosGerentesAuxiliares] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_FuncionariosProdutosGrupos]') is null create table [dbo].[TAB_FuncionariosProdutosGrupos] (
    [Cod] [int] not null identity,
    [CodFuncionarios] [int] null,
    [CodProdutosGrupos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatorios]') is null create table [dbo].[TAB_GeradorRelatorios] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodMenuTipos] [int] not null default 0,
    [CodMenuSubTipos] [int] null,
    [Finalidade] [int] null,
    [ImprimirFiltrosRelatorio] [bit] not null default 0,
    [Titulo] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [TelaMenu] [int] null,
    [RelatorioPadrao] [bit] not null default 0,
    [PaginasPorFolha] [int] not null default 0,
    [QuantidadeDeVias] [int] not null default 0,
    [GerarUmCodigoPorDocumento] [bit] not null default 0,
    [FormatoPadrao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatoriosArquivos]') is null create table [dbo].[TAB_GeradorRelatoriosArquivos] (
    [Cod] [int] not null identity,
    [ArquivoBytes] [varbinary](max) null,
    [CodGeradorRelatoriosVersoes] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatoriosArquivosSQLs]') is null create table [dbo].[TAB_GeradorRelatoriosArquivosSQLs] (
    [Cod] [int] not null identity,
    [CodGeradorRelatoriosArquivos] [int] not null default 0,
    [CodGeradorRelatoriosSQLs] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatoriosFiltrosParametros]') is null create table [dbo].[TAB_GeradorRelatoriosFiltrosParametros] (
    [Cod] [int] not null identity,
    [CodGeradorRelatorios] [int] null,
    [CodUsuarios] [int] null,
    [Componente] [int] not null default 0,
    [ConsultaSQLComponentePersonalizado] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [PermiteMultiplaSelecaoItens] [bit] not null default 0,
    [Nome] [nvarchar](max) null,
    [Opcional] [bit] not null default 0,
    [Operacao] [int] null,
    [Ordem] [int] not null default 0,
    [TipoCampo] [int] null,
    [TipoComponente] [int] null,
    [TipoParametro] [int] null,
    [TipoRegistro] [int] not null default 0,
    [TAB_GeradorRelatorios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatoriosFiltrosParametrosItens]') is null create table [dbo].[TAB_GeradorRelatoriosFiltrosParametrosItens] (
    [Cod] [int] not null identity,
    [CodGeradorRelatoriosFiltrosParametros] [int] null,
    [Descricao] [nvarchar](max) null,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatoriosSQLs]') is null create table [dbo].[TAB_GeradorRelatoriosSQLs] (
    [Cod] [int] not null identity,
    [CodGeradorRelatoriosVersoes] [int] not null default 0,
    [Nome] [nvarchar](max) null,
    [SQLConsulta] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GeradorRelatoriosVersoes]') is null create table [dbo].[TAB_GeradorRelatoriosVersoes] (
    [Cod] [int] not null identity,
    [CodUsuariosCriacao] [int] not null default 0,
    [CodGeradorRelatorios] [int] null,
    [Status] [int] not null default 0,
    [Versao] [int] not null default 0,
    [Texto] [nvarchar](max) null,
    [DataCriacao] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GerenciadoresComunicacaoWeb]') is null create table [dbo].[TAB_GerenciadoresComunicacaoWeb] (
    [Cod] [int] not null identity,
    [Token] [nvarchar](max) null,
    [DiretorioTEF] [nvarchar](max) null,
    [TipoTEF] [int] null,
    [InformacoesSubAdquirenciaTEF] [nvarchar](max) null,
    [NomeImpressoraCupom] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GerenciadoresComunicacaoWebImpressoras]') is null create table [dbo].[TAB_GerenciadoresComunicacaoWebImpressoras] (
    [Cod] [int] not null identity,
    [CodImpressoras] [int] not null default 0,
    [CodGerenciadoresComunicacaoWeb] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GerencialClientes]') is null create table [dbo].[TAB_GerencialClientes] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [JsonCamposVisiveis] [nvarchar](max) null,
    [Guia] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GraosBalanca]') is null create table [dbo].[TAB_GraosBalanca] (
    [Cod] [int] not null identity,
    [CodGraosMedidorUmidade] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GraosBalancaCameras]') is null create table [dbo].[TAB_GraosBalancaCameras] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [TipoIntegracaoCamera] [int] not null default 0,
    [MomentoCaptura] [int] not null default 0,
    [Endereco] [nvarchar](max) null,
    [Usuario] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [CodGraosBalanca] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GraosBalancaPesos]') is null create table [dbo].[TAB_GraosBalancaPesos] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodGraosBalanca] [int] null,
    [Peso] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GraosMedidorUmidade]') is null create table [dbo].[TAB_GraosMedidorUmidade] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GraosMedidorUmidadePercentuais]') is null create table [dbo].[TAB_GraosMedidorUmidadePercentuais] (
    [Cod] [int] not null identity,
    [CodGraosMedidorUmidade] [int] not null default 0,
    [PercentualUmidade] [decimal](18, 2) not null default 0,
    [PercentualPH] [decimal](18, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GruposAprovacoes]') is null create table [dbo].[TAB_GruposAprovacoes] (
    [Cod] [int] not null identity,
    [CodProdutosGrupos] [int] null,
    [CodCentrosCusto] [int] null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GruposAprovacoesFaixasValores]') is null create table [dbo].[TAB_GruposAprovacoesFaixasValores] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodGruposAprovacoes] [int] null,
    [ValorInicial] [decimal](18, 2) not null default 0,
    [ValorFinal] [decimal](15, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_GruposAprovacoesFaixasValoresAprovadores]') is null create table [dbo].[TAB_GruposAprovacoesFaixasValoresAprovadores] (
    [Cod] [int] not null identity,
    [CodGruposAprovacoesFaixasValores] [int] not null default 0,
    [CodUsuariosAprovadores] [int] not null default 0,
    [NivelUsuariosAprovadores] [tinyint] not null default 0,
    [Ativo] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Historicos]') is null create table [dbo].[TAB_Historicos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMApuracao]') is null create table [dbo].[TAB_ICMApuracao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [AnoMes] [int] not null default 0,
    [ValorTotalDebitos] [decimal](18, 2) not null default 0,
    [ValorAjustesDebitos] [decimal](18, 2) not null default 0,
    [ValorTotalAjutesDebitos] [decimal](18, 2) not null default 0,
    [ValorEstornosCreditos] [decimal](18, 2) not null default 0,
    [ValorTotalCreditos] [decimal](18, 2) not null default 0,
    [ValorAjustesCreditos] [decimal](18, 2) not null default 0,
    [ValorTotalAjustesCreditos] [decimal](18, 2) not null default 0,
    [ValorEstornosDebitos] [decimal](18, 2) not null default 0,
    [ValorSaldoCredorAnterior] [decimal](18, 2) not null default 0,
    [ValorSaldoDevedorApurado] [decimal](18, 2) not null default 0,
    [ValorTotalDeducoes] [decimal](18, 2) not null default 0,
    [ValorIcmsRecolher] [decimal](18, 2) not null default 0,
    [ValorSaldoCredorTransportar] [decimal](18, 2) not null default 0,
    [ValorDebitoExtraApuracao] [decimal](18, 2) not null default 0,
    [ValorSaldoDevedorTransportar] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMApuracaoAjustes]') is null create table [dbo].[TAB_ICMApuracaoAjustes] (
    [Cod] [int] not null identity,
    [CodICMApuracao] [int] not null default 0,
    [CodigoAjuste] [nvarchar](8) null,
    [DescricaoAjuste] [nvarchar](50) null,
    [ValorAjuste] [decimal](15, 2) null,
    [TipoAjuste] [int] null,
    [AjusteManual] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMApuracaoAjustesDocumentos]') is null create table [dbo].[TAB_ICMApuracaoAjustesDocumentos] (
    [Cod] [int] not null identity,
    [ValorAjuste] [decimal](15, 2) null,
    [CodICMApuracaoAjuste] [int] not null default 0,
    [NumeroDocumento] [nvarchar](max) null,
    [ChaveDocumento] [nvarchar](max) null,
    [CodigoItem] [nvarchar](max) null,
    [CodigoModelo] [nvarchar](max) null,
    [Serie] [nvarchar](max) null,
    [CodigoParticipante] [nvarchar](max) null,
    [DataEmissao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMApuracaoFCPDIFAL]') is null create table [dbo].[TAB_ICMApuracaoFCPDIFAL] (
    [Cod] [int] not null identity,
    [ValorSaldoCredorAnteriorDifal] [decimal](15, 2) null,
    [ValorTotalDebitosDifal] [decimal](15, 2) null,
    [ValorOutrosDebitosDifal] [decimal](15, 2) null,
    [ValorTotalCreditosDifal] [decimal](15, 2) null,
    [ValorOutrosCreditosDifal] [decimal](15, 2) null,
    [ValorSaldoDevedorAntesDeducoesDifal] [decimal](15, 2) null,
    [ValorDeducoesDifal] [decimal](15, 2) null,
    [ValorRecolherDifal] [decimal](15, 2) null,
    [ValorSaldoCredorTransportarDifal] [decimal](15, 2) null,
    [ValorSaldoCredorAnteriorFCP] [decimal](15, 2) null,
    [ValorTotalDebitosFCP] [decimal](15, 2) null,
    [ValorOutrosDebitosFCP] [decimal](15, 2) null,
    [ValorTotalCreditosFCP] [decimal](15, 2) null,
    [ValorOutrosCreditosFCP] [decimal](15, 2) null,
    [ValorSaldoDevedorAntesDeducoesFCP] [decimal](15, 2) null,
    [ValorRecolherFCP] [decimal](15, 2) null,
    [ValorDeducoesFCP] [decimal](15, 2) null,
    [ValorSaldoCredorTransportarFCP] [decimal](15, 2) null,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMFora]') is null create table [dbo].[TAB_ICMFora] (
    [Cod] [int] not null identity,
    [AlicotaDiferenciadaImportacao] [money] null,
    [AlicotaDiferenciadaImportacaoF] [money] null,
    [AlicotaInterna] [money] null,
    [AlicotaPessoaFisica] [money] null,
    [AlicotaPessoaJuridica] [money] null,
    [Estado] [nvarchar](max) null,
    [EstadoOrigem] [nvarchar](max) null,
    [Regiao] [tinyint] null,
    [ConveniadoSubstituicaoTributaria] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMGuias]') is null create table [dbo].[TAB_ICMGuias] (
    [Cod] [int] not null identity,
    [ValorAjuste] [money] null,
    [CodigoAjuste] [nvarchar](8) null,
    [DescricaoComplementar] [nvarchar](50) null,
    [DescricaoComplementar2] [nvarchar](50) null,
    [NumeroProcesso] [nvarchar](15) null,
    [NumeroDocumentoArrecadacao] [nvarchar](20) null,
    [DescricaoResumoProcesso] [nvarchar](50) null,
    [CodEmpresas] [int] null,
    [CodFinanceiroTitulos] [int] null,
    [Tipo] [int] not null default 0,
    [Data] [datetime] null,
    [OrigemProcesso] [int] null,
    [TipoAjusteApuracao] [int] not null default 0,
    [XMLConsultaGuia] [varbinary](max) null,
    [PDFGuia] [varbinary](max) null,
    [Situacao] [int] null,
    [InformacoesComplementares] [nvarchar](max) null,
    [EstadoRecolhimento] [nvarchar](max) null,
    [Motivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMGuiasDocumentos]') is null create table [dbo].[TAB_ICMGuiasDocumentos] (
    [Cod] [int] not null identity,
    [CodICMGuias] [int] null,
    [CodNotas] [int] null,
    [CodUsuarios] [int] null,
    [ValorAjuste] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMMensagem]') is null create table [dbo].[TAB_ICMMensagem] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodigoGiaVA] [nvarchar](max) null,
    [CodigoGiaVB] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMSTApuracao]') is null create table [dbo].[TAB_ICMSTApuracao] (
    [Cod] [int] not null identity,
    [ValorSaldoCredorAnterior] [decimal](15, 2) null,
    [ValorDevolucao] [decimal](15, 2) null,
    [ValorRessarcimento] [decimal](15, 2) null,
    [ValorOutrosCreditos] [decimal](15, 2) null,
    [ValorAjusteCreditos] [decimal](15, 2) null,
    [ValorRetencao] [decimal](15, 2) null,
    [ValorOutrosDebitos] [decimal](15, 2) null,
    [ValorAjustesDebitos] [decimal](15, 2) null,
    [ValorSaldoDevedorAntesDeducoes] [decimal](15, 2) null,
    [ValorDeducoes] [decimal](15, 2) null,
    [ValorIcmsSTRecolher] [decimal](15, 2) null,
    [ValorSaldoCredorTransportar] [decimal](15, 2) null,
    [CodEmpresas] [int] not null default 0,
    [AnoMes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMSTApuracaoAjustes]') is null create table [dbo].[TAB_ICMSTApuracaoAjustes] (
    [Cod] [int] not null identity,
    [ValorAjuste] [decimal](15, 2) null,
    [CodICMSTApuracao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMSubApuracao]') is null create table [dbo].[TAB_ICMSubApuracao] (
    [Cod] [int] not null identity,
    [ValorTotalDebitos] [decimal](15, 2) null,
    [ValorTotalAjusteDebitos] [decimal](15, 2) null,
    [ValorEstornoCreditos] [decimal](15, 2) null,
    [ValorTotalCreditos] [decimal](15, 2) null,
    [ValorTotalAjusteCreditos] [decimal](15, 2) null,
    [ValorEstornoDebitos] [decimal](15, 2) null,
    [ValorSaldoCredorAnterior] [decimal](15, 2) null,
    [ValorSaldoDevedorApurado] [decimal](15, 2) null,
    [ValorTotalDeducoes] [decimal](15, 2) null,
    [ValorICMSRecolher] [decimal](15, 2) null,
    [ValorSaldoCredorTransportar] [decimal](15, 2) null,
    [CodICMSTApuracao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMSubApuracaoAjustes]') is null create table [dbo].[TAB_ICMSubApuracaoAjustes] (
    [Cod] [int] not null identity,
    [ValorAjuste] [decimal](15, 2) null,
    [CodICMSubApuracao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ICMSubApuracaoDocumentos]') is null create table [dbo].[TAB_ICMSubApuracaoDocumentos] (
    [Cod] [int] not null identity,
    [ValorAjuste] [decimal](15, 2) null,
    [Quantidade] [money] null,
    [CodICMSubApuracaoAjustes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Impressoras]') is null create table [dbo].[TAB_Impressoras] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNew]') is null create table [dbo].[TAB_IndicadoresNew] (
    [Cod] [int] not null identity,
    [LimiarInferior] [decimal](12, 2) null,
    [LimiarSuperior] [decimal](12, 2) null,
    [CodFinanceiroDre] [int] null,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    [CodUsuariosCriador] [int] not null default 0,
    [CodIndicadoresNewRepositorioMetas] [int] null,
    [Titulo] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [FonteDados] [int] not null default 0,
    [Agrupamento] [int] not null default 0,
    [AgrupamentoOpcao] [int] null,
    [AgrupamentoOpcaoValor] [int] null,
    [MostrarOutrosResultados] [bit] null,
    [NivelPosicaoProdutosGrupos] [int] null,
    [ConsiderarValoresPedido] [int] not null default 0,
    [ComposicaoFormula] [nvarchar](max) null,
    [SQLConsulta] [nvarchar](max) null,
    [Apresentacao] [int] not null default 0,
    [Tamanho] [nvarchar](max) null,
    [Legenda] [int] not null default 0,
    [PeriodoTipo] [int] not null default 0,
    [PeriodoIntervalo] [int] null,
    [PeriodoValor] [int] null,
    [PeriodoDataInicial] [datetime] null,
    [PeriodoDataFinal] [datetime] null,
    [CasasDecimais] [int] null,
    [Prefixo] [nvarchar](max) null,
    [Sufixo] [nvarchar](max) null,
    [TamanhoFonte] [tinyint] null,
    [TamanhoFontePrefixo] [tinyint] null,
    [TamanhoFonteSufixo] [tinyint] null,
    [CorBackground] [nvarchar](max) null,
    [CorBackgroundLimiarInferior] [nvarchar](max) null,
    [CorBackgroundLimiarSuperior] [nvarchar](max) null,
    [CorDaFonte] [nvarchar](max) null,
    [CorDaFonteTitulo] [nvarchar](max) null,
    [CorDaFonteLimiarInferior] [nvarchar](max) null,
    [CorDaFonteLimiarSuperior] [nvarchar](max) null,
    [TipoIndicadorValor] [int] null,
    [FormatoApresentacaoValor] [int] null,
    [AliasLimiarIndicador] [nvarchar](max) null,
    [AliasLimiarLinha] [nvarchar](max) null,
    [LimiarInferiorNumeroLinha] [decimal](18, 2) null,
    [LimiarSuperiorNumeroLinha] [decimal](18, 2) null,
    [LimiarInferiorDataLinha] [datetime] null,
    [LimiarSuperiorDataLinha] [datetime] null,
    [CorLimiarInferiorLinha] [nvarchar](max) null,
    [CorLimiarLinha] [nvarchar](max) null,
    [CorLimiarSuperiorLinha] [nvarchar](max) null,
    [JSExecutar] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewCondicoes]') is null create table [dbo].[TAB_IndicadoresNewCondicoes] (
    [Cod] [int] not null identity,
    [CodIndicadoresNew] [int] not null default 0,
    [Chave] [int] not null default 0,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewDashboards]') is null create table [dbo].[TAB_IndicadoresNewDashboards] (
    [Cod] [int] not null identity,
    [CodUsuariosCriador] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewDashboardsFiltros]') is null create table [dbo].[TAB_IndicadoresNewDashboardsFiltros] (
    [Cod] [int] not null identity,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewDashboardsFiltrosConfiguracoes]') is null create table [dbo].[TAB_IndicadoresNewDashboardsFiltrosConfiguracoes] (
    [Cod] [int] not null identity,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewDashboardsOrdem]') is null create table [dbo].[TAB_IndicadoresNewDashboardsOrdem] (
    [Cod] [int] not null identity,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [Ordem] [int] not null default 0,
    [Favorito] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewDashboardsTextos]') is null create table [dbo].[TAB_IndicadoresNewDashboardsTextos] (
    [Cod] [int] not null identity,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    [Texto] [nvarchar](max) null,
    [Tamanho] [nvarchar](max) null,
    [Fonte] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewDashboardsUsuarios]') is null create table [dbo].[TAB_IndicadoresNewDashboardsUsuarios] (
    [Cod] [int] not null identity,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewMetas]') is null create table [dbo].[TAB_IndicadoresNewMetas] (
    [Cod] [int] not null identity,
    [AgrupamentoValor] [decimal](12, 2) null,
    [CodIndicadoresNew] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewParametrosConsultaSQL]') is null create table [dbo].[TAB_IndicadoresNewParametrosConsultaSQL] (
    [Cod] [int] not null identity,
    [EnderecoLink] [nvarchar](255) null,
    [CodIndicadoresNew] [int] null,
    [CodUsuarios] [int] null,
    [OrdemColuna] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewRepositorioMetas]') is null create table [dbo].[TAB_IndicadoresNewRepositorioMetas] (
    [Cod] [int] not null identity,
    [FonteDados] [int] not null default 0,
    [TipoAgrupamento] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewRepositorioMetasAgrupamentos]') is null create table [dbo].[TAB_IndicadoresNewRepositorioMetasAgrupamentos] (
    [Cod] [int] not null identity,
    [FonteDados] [int] not null default 0,
    [CodIndicadoresNewRepositorioMetas] [int] not null default 0,
    [TipoAgrupamento] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewRepositorioMetasValores]') is null create table [dbo].[TAB_IndicadoresNewRepositorioMetasValores] (
    [Cod] [int] not null identity,
    [ValorMeta] [decimal](15, 4) null,
    [CodIndicadoresNewRepositorioMetasAgrupamentos] [int] null,
    [CodIndicadoresNewRepositorioMetas] [int] not null default 0,
    [CodAgrupamentosValores] [int] null,
    [CodAgrupamento] [nvarchar](max) null,
    [DescricaoAgrupamento] [nvarchar](max) null,
    [DataInicial] [datetime] null,
    [DataFinal] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_IndicadoresNewUsuarios]') is null create table [dbo].[TAB_IndicadoresNewUsuarios] (
    [Cod] [int] not null identity,
    [CodIndicadoresNew] [int] not null default 0,
    [CodIndicadoresNewDashboards] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Kardex]') is null create table [dbo].[TAB_Kardex] (
    [Cod] [int] not null identity,
    [QuantidadeNota] [money] null,
    [EstoqueAtual] [money] null,
    [Custo] [decimal](20, 8) null,
    [CustoMedio] [decimal](20, 8) null,
    [CustoBaseAVista] [decimal](20, 8) null,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] null,
    [CodUsuarios] [int] null,
    [CodNotas] [int] null,
    [CodProducoesCoprodutosSubprodutos] [int] null,
    [CodProdutos] [int] not null default 0,
    [TipoEstoque] [tinyint] null,
    [Lote] [nvarchar](max) null,
    [NumeroNota] [bigint] null,
    [Data] [datetime] null,
    [Situacao] [nvarchar](max) null,
    [Motivo] [nvarchar](max) null,
    [CodPacking] [int] null,
    [CodProducoesSementes] [int] null,
    [CodProducoes] [int] null,
    [CodProducao] [int] null,
    [CodAgroAtividades] [int] null,
    [DescarteProducaoSemente] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_KardexHistoricosCustos]') is null create table [dbo].[TAB_KardexHistoricosCustos] (
    [Cod] [int] not null identity,
    [ValorUnitario] [decimal](15, 4) null,
    [ValorFrete] [decimal](15, 4) null,
    [ValorFreteCTE] [decimal](15, 4) null,
    [ValorIPI] [decimal](15, 4) null,
    [ValorDespesasAcessorias] [decimal](15, 4) null,
    [ValorSubstituicaoTributaria] [decimal](15, 4) null,
    [ValorSubstituicaoTributariaDiminuirCusto] [decimal](15, 4) null,
    [ValorFCPST] [decimal](15, 4) null,
    [ValorGuiaST] [decimal](15, 4) null,
    [ValorGuiaFCPST] [decimal](15, 4) null,
    [ValorDiferencialAliquota] [decimal](15, 4) null,
    [ValorDesconto] [decimal](15, 4) null,
    [ValorAbatimento] [decimal](15, 4) null,
    [ValorICM] [decimal](15, 4) null,
    [ValorPIS] [decimal](15, 4) null,
    [ValorCOFINS] [decimal](15, 4) null,
    [ValorCOFINSImportacao] [decimal](15, 4) null,
    [ValorDescontoProcessoImportacao] [decimal](15, 4) null,
    [OutrosValoresAdicionaisCompra] [decimal](15, 4) null,
    [ValorII] [decimal](15, 4) null,
    [CodKardex] [int] not null default 0,
    [ValorICMSCTE] [decimal](18, 2) null,
    [ValorSeguro] [decimal](18, 2) null,
    [ValorIcmsSTRetidoCompra] [decimal](18, 2) null,
    [ValorDevolvido] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_LocalArmazenamento]') is null create table [dbo].[TAB_LocalArmazenamento] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MDFe]') is null create table [dbo].[TAB_MDFe] (
    [Cod] [int] not null identity,
    [CodMotivoCancelamento] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MDFeSeguroCarga]') is null create table [dbo].[TAB_MDFeSeguroCarga] (
    [Cod] [int] not null identity,
    [CodMDFe] [int] null,
    [CodUsuarios] [int] null,
    [ResponsavelSeguro] [int] null,
    [CodClientesResponsavelSeguro] [int] null,
    [CodClientesSeguradora] [int] not null default 0,
    [NumeroApoliceSeguro] [nvarchar](max) null,
    [NumeroAverbacaoSeguro] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MeiosPagamentos]') is null create table [dbo].[TAB_MeiosPagamentos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    [Abreviatura] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MeiosPagamentosFormas]') is null create table [dbo].[TAB_MeiosPagamentosFormas] (
    [Cod] [int] not null identity,
    [CodMeiosPagamentos] [int] null,
    [CodFormasPagamentos] [int] not null default 0,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Mensagens]') is null create table [dbo].[TAB_Mensagens] (
    [Cod] [int] not null identity,
    [EmailDestinatarios] [nvarchar](max) null,
    [Assunto] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    [DataEnvio] [datetime] not null,
    [Lida] [bit] not null default 0,
    [DataLeitura] [datetime] null,
    [TipoCaixaMensagem] [int] not null default 0,
    [CodUsuariosDestinatario] [int] null,
    [CodUsuariosRemetente] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MensagensDocumentos]') is null create table [dbo].[TAB_MensagensDocumentos] (
    [Cod] [int] not null identity,
    [Finalidade] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [CodigoGiaVA] [nvarchar](max) null,
    [CodigoGiaVB] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MensagensProvedores]') is null create table [dbo].[TAB_MensagensProvedores] (
    [Cod] [int] not null identity,
    [IdMensagemMeta] [nvarchar](max) null,
    [ConteudoMensagem] [nvarchar](max) null,
    [Erro] [nvarchar](max) null,
    [MensagemRecebida] [bit] not null default 0,
    [CaminhoArquivo] [nvarchar](max) null,
    [DataEnvio] [datetime] not null,
    [NomeArquivo] [nvarchar](max) null,
    [CodUsuarios] [int] null,
    [CodProvedoresContatos] [int] null,
    [CodTemplatesMensagens] [int] null,
    [CodConfiguradorProvedores] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MensagensProvedoresErros]') is null create table [dbo].[TAB_MensagensProvedoresErros] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Data] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Menu]') is null create table [dbo].[TAB_Menu] (
    [Cod] [int] not null,
    [CodMenuSelecionar] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [PaginaChamar] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    [Visivel] [bit] not null default 0,
    [Ordem] [int] not null default 0,
    [ToolTipTop] [nvarchar](max) null,
    [Icone] [nvarchar](max) null,
    [Imagem] [nvarchar](max) null,
    [Mosaico] [bit] not null default 0,
    [CodMenuTipo] [int] not null default 0,
    [CodMenuSubTipo] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MenuMobile]') is null create table [dbo].[TAB_MenuMobile] (
    [Cod] [int] not null,
    [CodMenuMobileTipo] [int] not null default 0,
    [Descricao] [varchar](100) null,
    [VersaoMinima] [varchar](20) null,
    [Ordem] [int] null,
    [CodMenuMobileSubTipo] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MenuMobileSubTipo]') is null create table [dbo].[TAB_MenuMobileSubTipo] (
    [Cod] [int] not null,
    [Descricao] [varchar](100) null,
    [CodMenuMobileTipo] [int] null,
    [Ordem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MenuMobileTipo]') is null create table [dbo].[TAB_MenuMobileTipo] (
    [Cod] [int] not null,
    [Descricao] [varchar](100) null,
    [Ordem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MenuSubTipo]') is null create table [dbo].[TAB_MenuSubTipo] (
    [Cod] [int] not null,
    [CodMenuTipo] [int] not null default 0,
    [Descricao] [varchar](100) null,
    [Ordem] [int] null,
    [Ativo] [bit] null,
    [Icone] [varchar](100) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MenuTipo]') is null create table [dbo].[TAB_MenuTipo] (
    [Cod] [int] not null,
    [Descricao] [varchar](100) null,
    [Ordem] [int] null,
    [Ativo] [bit] null,
    [Icone] [varchar](100) null,
    [Cor] [varchar](20) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_MobileSincronizacaoLog]') is null create table [dbo].[TAB_MobileSincronizacaoLog] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [Entidade] [nvarchar](max) null,
    [Operacao] [int] not null default 0,
    [DataInicioApi] [datetime] null,
    [DataFimApi] [datetime] null,
    [TempoApi] [decimal](8, 4) not null default 0,
    [DataInicioGravar] [datetime] null,
    [DataFimGravar] [datetime] null,
    [TempoGravar] [decimal](8, 4) not null default 0,
    [TempoTotal] [decimal](8, 4) not null default 0,
    [QuantidadeRegistros] [int] null,
    [SincronizacaoID] [nvarchar](max) null,
    [DataCriacao] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Moedas]') is null create table [dbo].[TAB_Moedas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [BonificacaoMaxima] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Moega]') is null create table [dbo].[TAB_Moega] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Motivos]') is null create table [dbo].[TAB_Motivos] (
    [Cod] [int] not null identity,
    [Tipo] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NaturezaOperacao]') is null create table [dbo].[TAB_NaturezaOperacao] (
    [Cod] [int] not null identity,
    [AtualizaLivrosFiscais] [bit] null,
    [AquisicaoServicos] [bit] null,
    [AtualizaFlex] [tinyint] null,
    [AtualizarCustoReposicaoCadastroProduto] [bit] null,
    [AtualizarValorComercial] [bit] null,
    [OrigemValorComercial] [tinyint] not null default 0,
    [AtualizaSomenteICM] [bit] null,
    [BaseCalculoCreditoPisCofins] [nvarchar](max) null,
    [Bonificacao] [bit] null,
    [CalcularFundoReformaRS] [bit] null,
    [CarregarCustoNotaOrigemValorUnitario] [bit] null,
    [CompraPneusSofit] [bit] null,
    [CalcularFUNDERSUL] [bit] null,
    [CalcularFUNDEMS] [bit] null,
    [CalcularCDO] [bit] null,
    [CodBancos] [int] null,
    [CodPlanoContas] [int] null,
    [ConsiderarIPI] [int] null,
    [ConsiderarMercadoriasBonificadasCusto] [bit] null,
    [ConsiderarIcmsSTRetidoCusto] [bit] null,
    [ConsumoProprio] [bit] null,
    [CompraMercadorias] [bit] null,
    [CompraEntregaFutura] [bit] null,
    [CodProdutosPrecosTiposMinimo] [int] null,
    [CodTipoCreditoPisCofins] [nvarchar](max) null,
    [CodigoContribuicaoSocial] [nvarchar](max) null,
    [CSTIPI] [nvarchar](max) null,
    [CodigoEnquadramentoIPI] [nvarchar](max) null,
    [CalcularDiferencialAliquota] [bit] null,
    [CodContratosModelos] [int] null,
    [CodNaturezaOperacaoBuscaNFComporOutrasDeducoes] [int] null,
    [CodNaturezaOperacaoTransferencia] [int] null,
    [ComissaoRepresentante] [int] null,
    [Descricao] [nvarchar](max) null,
    [Inativo] [bit] null,
    [InativoRelatorios] [bit] null,
    [CFOPDentro] [nvarchar](max) null,
    [CFOPDentroServicos] [nvarchar](max) null,
    [CFOPDentroST] [nvarchar](max) null,
    [CFOPFora] [nvarchar](max) null,
    [CFOPForaServicos] [nvarchar](max) null,
    [CFOPForaST] [nvarchar](max) null,
    [CSOSNDentro] [nvarchar](max) null,
    [CSOSNFora] [nvarchar](max) null,
    [CSTDentro] [nvarchar](max) null,
    [CSTFora] [nvarchar](max) null,
    [CSTPis] [nvarchar](max) null,
    [CSTCofins] [nvarchar](max) null,
    [Cofins] [bit] null,
    [Custo] [bit] null,
    [DataUltimaAlteracao] [datetime] null,
    [DescontarFETHAB] [bit] null,
    [DescontarIMAFIR] [bit] null,
    [DescontarIAGRO] [bit] null,
    [DescontarFUNDEINFRA] [bit] null,
    [DevolucaoNotaOrigem] [bit] null,
    [DevolucaoRemessaEntregaFutura] [bit] null,
    [DevolucaoCompraVendaEntregaFutura] [bit] null,
    [DescontoPontualidade] [decimal](18, 2) null,
    [EmiteGNRE] [bit] null,
    [EmiteNFSe] [bit] null,
    [EmiteNota] [bit] null,
    [EmiteRelatoriosPersonalizados] [bit] null,
    [EmiteCTe] [bit] null,
    [EnviarSMS] [bit] not null default 0,
    [EnviarEmailOrdemEntrega] [bit] null,
    [EmiteNFCERecebimento] [bit] null,
    [EnviarMovimentoIntegracoesEstaduaisAgrotoxicos] [bit] null,
    [FinalidadeNFe] [tinyint] null,
    [FormaPagamentoDinheiro] [tinyint] null,
    [FormaPagamentoAPrazo] [tinyint] null,
    [FormaPagamentoBoleto] [tinyint] null,
    [FormaPagamentoCartao] [tinyint] null,
    [FormaPagamentoCheque] [tinyint] null,
    [FormaPagamentoCredito] [tinyint] null,
    [FormaPagamentoDevolucao] [tinyint] null,
    [FormaPagamentoValePresente] [tinyint] null,
    [GeraDiferencialAliquota] [bit] null,
    [GravarCustoReposicaoCustoMedio] [bit] null,
    [AtualizarCustosDevolucaoCompra] [bit] null,
    [GerarRegistroR4010] [bit] null,
    [HabilitarAssinaturaEletronica] [bit] null,
    [ImportarProdutosSemFazerVinculoNotaOrigem] [bit] null,
    [IntegrarMobile] [bit] null,
    [IntegraSofit] [bit] null,
    [IntegraRedBull] [bit] null,
    [IncluirIPIBaseICMS] [tinyint] null,
    [IntegrarCyberlog] [bit] null,
    [IntegrarIhara] [bit] null,
    [IntegrarCorteva] [bit] null,
    [IntegrarBasf] [bit] null,
    [IntegrarRalsarex] [bit] null,
    [IntegrarUPL] [bit] null,
    [IntegrarFMC] [bit] null,
    [IntegrarSumitomoChemical] [bit] null,
    [ListarRelatorioFiscalSaidasMS] [bit] null,
    [Mensagem] [nvarchar](max) null,
    [Agrupamento] [nvarchar](max) null,
    [NaoEmitirReceituario] [bit] null,
    [NaoEnviarEmail] [bit] null,
    [NaoGravarCustosNF] [bit] null,
    [NaturezaReceitaPisCofins] [nvarchar](max) null,
    [NaoControlarPrecoMinimo] [bit] null,
    [NaoBloquearVendaQuantidadeDiferenteEmbalagem] [bit] null,
    [NaoCalculaIPI] [bit] null,
    [NaoCalculaFCP] [bit] null,
    [NaoValidarLimiteCredito] [bit] null,
    [NFSeCalcularISSQN] [bit] null,
    [NFSeReterISSQN] [bit] null,
    [NFSeReterPisCofins] [bit] null,
    [NFSeReterCSLL] [bit] null,
    [NFSeReterIRRF] [bit] null,
    [NFSeReterINSS] [bit] null,
    [NFSeNaoConsiderarDeducoesBaseCalculoINSS] [bit] null,
    [NFSeNaoConsiderarDeducoesBaseCalculoISSQN] [bit] null,
    [NFSeNaoConsiderarDeducoesBaseCalculoIRRF] [bit] null,
    [NFSeNaoConsiderarDeducoesBaseCalculoCSLL] [bit] null,
    [Pis] [bit] null,
    [PrestacaoServicos] [bit] null,
    [PercentualFundoReformaRS] [decimal](18, 2) null,
    [PercentualDeducao] [decimal](18, 2) null,
    [PermiteAdicionarProdutoSemValorNF] [bit] null,
    [RemessaCompraFutura] [bit] null,
    [RemessaEntregaFutura] [bit] null,
    [Serie] [nvarchar](max) null,
    [SolicitarNotaOrigem] [bit] null,
    [SolicitarClienteDestinoFinanceiro] [bit] null,
    [TipoEstoque1] [nvarchar](max) null,
    [TipoEstoque2] [nvarchar](max) null,
    [TipoEstoque3] [nvarchar](max) null,
    [TipoEstoque4] [nvarchar](max) null,
    [TipoEstoque5] [nvarchar](max) null,
    [TipoEstoque6] [nvarchar](max) null,
    [TipoEstoque7] [nvarchar](max) null,
    [TipoEstoque8] [nvarchar](max) null,
    [TipoEstoque9] [nvarchar](max) null,
    [TipoEstoque10] [nvarchar](max) null,
    [TipoEstoque11] [nvarchar](max) null,
    [TipoEstoque12] [nvarchar](max) null,
    [TipoEstoque13] [nvarchar](max) null,
    [TipoEstoque14] [nvarchar](max) null,
    [TipoEstoque15] [nvarchar](max) null,
    [TipoFrete] [int] null,
    [Tipo] [bit] null,
    [Transferencia] [bit] null,
    [UtilizarProdutoTransferencia] [bit] null,
    [UtilizarControleEntregaNF] [bit] null,
    [CodCentrosCusto] [int] null,
    [CodSubCentrosCusto] [int] null,
    [IndicadorPresenca] [int] null,
    [Funrural] [bit] null,
    [Senar] [bit] null,
    [SolicitaNfp] [bit] null,
    [DescontoPadrao] [decimal](18, 2) null,
    [AcrescimoPadrao] [decimal](18, 2) null,
    [TipoOperacaoVeiculos] [nvarchar](max) null,
    [GerarValePresente] [bit] null,
    [VendaMercadorias] [bit] null,
    [VendaEntregaFutura] [bit] null,
    [EmiteDuplicata] [bit] null,
    [ConsiderarValorDifAliquotaComAntecipacao] [bit] not null default 0,
    [CodTipoDocumentoCP] [int] null,
    [FormulaValorComercial] [nvarchar](max) null,
    [EmiteOrdemEntrega] [bit] null,
    [ObrigarInformarValePresente] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NaturezaOperacaoGeradorRelatorios]') is null create table [dbo].[TAB_NaturezaOperacaoGeradorRelatorios] (
    [Cod] [int] not null identity,
    [CodNaturezaOperacao] [int] not null default 0,
    [CodGeradorRelatorio] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NaturezaOperacaoGraos]') is null create table [dbo].[TAB_NaturezaOperacaoGraos] (
    [Cod] [int] not null identity,
    [DevolucaoDeposito] [int] not null default 0,
    [CompraFixarDevolucao] [int] not null default 0,
    [CodNaturezaOperacao] [int] null,
    [Compra] [int] null,
    [CompraFixacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NCM]') is null create table [dbo].[TAB_NCM] (
    [Cod] [int] not null,
    [UF] [nvarchar](max) null,
    [Chave] [nvarchar](max) null,
    [DataUltimaAlteracao] [date] null,
    [AliquotaFederal] [decimal](5, 2) null,
    [AliquotaFederalImportacao] [decimal](5, 2) null,
    [AliquotaEstadual] [decimal](5, 2) null,
    [AliquotaMunicipal] [decimal](5, 2) null,
    [NCM] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [Tipo] [nvarchar](max) null,
    [Fonte] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NiveisPremiacoes]') is null create table [dbo].[TAB_NiveisPremiacoes] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Notas]') is null create table [dbo].[TAB_Notas] (
    [HoraEmissao] [nvarchar](max) null,
    [ValorDespesas] [decimal](18, 2) null,
    [Cod] [int] not null identity,
    [Modelo] [nvarchar](max) null,
    [Origem] [nvarchar](10) null,
    [CodVendedor] [int] null,
    [NFeProtocoloEnvio] [nvarchar](max) null,
    [CNPJCPFCliente] [nvarchar](max) null,
    [PesoBruto] [money] null,
    [PesoLiquido] [money] null,
    [ValorDesconto] [money] null,
    [ValorAcrescimo] [money] null,
    [ValorFrete] [money] null,
    [TipoFrete] [int] null,
    [ValorContabil] [money] null,
    [ValorTotalProduto] [money] null,
    [ValorTotalServico] [money] null,
    [ValorFunrural] [money] null,
    [ValorINSS] [money] null,
    [ValorSenar] [money] null,
    [ValorRoyalties] [money] null,
    [BaseCalculoINSS] [decimal](20, 2) null,
    [DescontoPontosFidelidade] [decimal](18, 2) null,
    [BaseCalculoCSLL] [money] null,
    [ValorCSLL] [money] null,
    [BaseCalculoIRRF] [money] null,
    [ValorIRF] [money] null,
    [BaseCalculoCOFINSRetencao] [money] null,
    [ValorCOFINSRetencao] [money] null,
    [BaseCalculoPISRetencao] [money] null,
    [ValorPISRetencao] [money] null,
    [CodClientesEnderecos] [int] null,
    [CodClientesEnderecosRetirada] [int] null,
    [CodEmpresas] [int] not null default 0,
    [CodECommerce] [int] null,
    [CodClientes] [int] not null default 0,
    [CodTransportadores] [int] null,
    [CodUsuariosCriacao] [int] null,
    [CodUsuariosCancelamento] [int] null,
    [CodNaturezaOperacao] [int] not null default 0,
    [CodContratos] [int] null,
    [CodComexProcessos] [int] null,
    [CodMotivoCancelamento] [int] null,
    [CodECF] [int] null,
    [DataControleSincronizacao] [datetime] null,
    [NumeroNota] [bigint] not null default 0,
    [DataEmissao] [datetime] not null,
    [DataEmissaoOriginal] [datetime] null,
    [Situacao] [nvarchar](max) null,
    [EmissaoPropria] [nvarchar](max) null,
    [NFeID] [nvarchar](max) null,
    [NFSEID] [nvarchar](max) null,
    [NotaOrigem] [nvarchar](max) null,
    [CodNotaOrigem] [int] null,
    [DataCriacao] [datetime] null,
    [MensagemNota] [nvarchar](max) null,
    [Especie] [nvarchar](max) null,
    [Safra] [int] null,
    [CodVendedorAuxiliar] [int] null,
    [CodCidades] [int] null,
    [CodClientesInscricoes] [int] null,
    [IntegradaConciliadorasCartoes] [bit] not null default 0,
    [Serie] [nvarchar](max) null,
    [PlacaTransportador] [nvarchar](max) null,
    [EmailEnviado] [int] null,
    [MensagemErroEnvioEmail] [nvarchar](max) null,
    [ArquivoAnexoEmailDescricao] [nvarchar](max) null,
    [IntegradaGiver] [bit] null,
    [Tipo] [bit] null,
    [TAB_Funcionarios_Cod] [int] null,
    [NomeCli] [nvarchar](60) null,
    [CodTerminal] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasArquivos]') is null create table [dbo].[TAB_NotasArquivos] (
    [Cod] [int] not null identity,
    [CodNotas] [int] null,
    [CodUsuarios] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    [Data] [datetime] not null,
    [Origem] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasAssinaturas]') is null create table [dbo].[TAB_NotasAssinaturas] (
    [Cod] [int] not null identity,
    [CodNotas] [int] not null default 0,
    [CodUsuarios] [int] null,
    [Assinado] [bit] not null default 0,
    [Documento] [int] not null default 0,
    [DataAssinatura] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasCartaCorrecao]') is null create table [dbo].[TAB_NotasCartaCorrecao] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasCentrosCusto]') is null create table [dbo].[TAB_NotasCentrosCusto] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [CodCentrosCusto] [int] not null default 0,
    [CodNotas] [int] null,
    [CodSubCentrosCusto] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasDestinadas]') is null create table [dbo].[TAB_NotasDestinadas] (
    [Cod] [int] not null identity,
    [ValorTotal] [decimal](15, 2) not null default 0,
    [CodEmpresas] [int] not null default 0,
    [NFeID] [nvarchar](max) null,
    [Numero] [int] not null default 0,
    [DataEmissao] [datetime] not null,
    [Emitente] [nvarchar](max) null,
    [EmitenteCNPJ] [nvarchar](max) null,
    [XMLNFe] [nvarchar](max) null,
    [Situacao] [nvarchar](max) null,
    [StatusDocumento] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasFormasPagamento]') is null create table [dbo].[TAB_NotasFormasPagamento] (
    [Cod] [int] not null identity,
    [CodNotas] [int] null,
    [Data] [datetime] null,
    [CodUsuarios] [int] null,
    [ObservacaoFinanceiraParcela] [nvarchar](max) null,
    [Tipo] [tinyint] null,
    [Valor] [decimal](19, 4) null,
    [CodBancos] [int] null,
    [CreditoCodFinanceiroTitulos] [int] null,
    [CodBandeirasCartao] [int] null,
    [CodValesPresente] [int] null,
    [IDTransacaoCartao] [nvarchar](max) null,
    [TotalParcelasCartao] [tinyint] null,
    [TransacaoTEF] [bit] null,
    [TransacaoPOS] [bit] null,
    [TEFCancelado] [bit] null,
    [TEFConfirmado] [bit] null,
    [NSUCartao] [nvarchar](max) null,
    [CodigoFinalizacaoTransacaoCartao] [nvarchar](max) null,
    [TEFRedeAdquirente] [nvarchar](max) null,
    [TEFDataTransacao] [datetime] null,
    [TEFHoraTransacao] [nvarchar](max) null,
    [CodCondicoesPagamentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasImpostosProvenienteDocumentoFiscal]') is null create table [dbo].[TAB_NotasImpostosProvenienteDocumentoFiscal] (
    [Cod] [int] not null identity,
    [Aliquota] [decimal](5, 2) null,
    [Valor] [decimal](15, 2) null,
    [ValorBase] [decimal](15, 2) null,
    [CodNotas] [int] null,
    [CodProdutos] [int] null,
    [CodUsuarios] [int] null,
    [CodigoAjuste] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasItens]') is null create table [dbo].[TAB_NotasItens] (
    [Cod] [int] not null identity,
    [CodAutorizacaoFaturamentoNewItens] [int] null,
    [CodContratosGraos] [int] null,
    [CodContratosGraosCPR] [int] null,
    [CodContratosGraosFaturar] [int] null,
    [CodEquipamentos] [int] null,
    [CodNotas] [int] null,
    [CodUsuarios] [int] null,
    [CodNotasItensSubstituicaoTributariaRetidoCompra] [int] null,
    [CodPedidos] [int] null,
    [ItemPedido] [int] null,
    [CodProdutos] [int] not null default 0,
    [CodProdutosKitPai] [int] null,
    [CodigoNaturezaRendimento] [nvarchar](max) null,
    [AliqCofins] [money] null,
    [AliqCofinsImportacaoCredito] [money] null,
    [AliqIRRF] [money] null,
    [AliqISSQN] [money] null,
    [AliqPis] [money] null,
    [AliquotaCofinsRetencao] [money] null,
    [AliquotaDifal] [money] null,
    [AliquotaFCP] [money] null,
    [AliquotaFCPICMS] [decimal](5, 2) null,
    [AliquotaFCPST] [decimal](5, 2) null,
    [AliquotaICMDiferido] [money] null,
    [AliquotaPisRetencao] [money] null,
    [AliquotaTotalTributosEstadual] [money] null,
    [AliquotaTotalTributosFederal] [money] null,
    [AliquotaTotalTributosMunicipal] [money] null,
    [ART] [nvarchar](max) null,
    [BaseCalculoCofins] [money] null,
    [BaseCalculoCreditoPisCofins] [nvarchar](max) null,
    [BaseCalculoFCP] [money] null,
    [BaseCalculoFCPICMS] [decimal](15, 2) null,
    [BaseCalculoFCPST] [decimal](15, 2) null,
    [BaseCalculoFCPSTRetidoCompra] [decimal](15, 2) null,
    [BaseCalculoICMSubstituicao] [money] null,
    [BaseCalculoICMSubstituicaoRetidoCompra] [money] null,
    [BaseCalculoIPI] [money] null,
    [BaseCalculoISSQN] [decimal](20, 2) null,
    [BaseCalculoISSQNRetido] [decimal](20, 2) null,
    [BaseCalculoPis] [money] null,
    [BaseCalculoINSS] [decimal](18, 2) null,
    [CFOP] [nvarchar](max) null,
    [CodAgendamentoEntregaTipos] [int] null,
    [CodClientesPrecosEspecifico] [int] null,
    [CodCulturasTiposGrao] [int] null,
    [CodCulturas] [int] null,
    [CodCulturasReceituario] [int] null,
    [CodEmbalagens] [int] null,
    [CodigoBeneficioFiscal] [nvarchar](max) null,
    [CodigoContribuicaoSocial] [nvarchar](max) null,
    [CodigoMotivoDesoneracaoICMS] [tinyint] null,
    [CodigoFabricante] [nvarchar](max) null,
    [CodNotaOrigem] [int] null,
    [CodNotasItensOrigem] [int] null,
    [CodOrdensServicosNew] [int] null,
    [CodPedidosItensDevolucao] [int] null,
    [CodPostosBombasBicos] [int] null,
    [CodPostosTanques] [int] null,
    [CodPrescritor] [int] null,
    [CodPreVendaItens] [int] null,
    [CodProdutosOrigem] [int] null,
    [CodProdutosPrecos] [int] null,
    [CodProdutosPrecosTipos] [int] null,
    [CodReceitaDiagnosticos] [int] null,
    [CodRegrasICMS] [int] null,
    [CodRegrasICMSInformada] [int] null,
    [CodRegrasPisCofins] [int] null,
    [CodRegrasPromocoes] [int] null,
    [CodRegrasPromocoesItemSemSaldo] [int] null,
    [CodSementesLotes] [int] null,
    [CodSementesTratamentos] [int] null,
    [CodTipoCreditoPisCofins] [nvarchar](max) null,
    [CSOSN] [nvarchar](max) null,
    [CSTCofins] [nvarchar](max) null,
    [CSTCofinsSaida] [nvarchar](max) null,
    [CSTIPI] [nvarchar](max) null,
    [CSTPis] [nvarchar](max) null,
    [CSTPisSaida] [nvarchar](max) null,
    [CustoBaseAVista] [decimal](20, 8) null,
    [CustoReal] [money] null,
    [CustoTabela] [money] null,
    [DataDesembaraco] [datetime] null,
    [DataDI] [datetime] null,
    [DataPrescricao] [datetime] null,
    [DesconsiderarIcmsDesoneradoTotalNF] [bit] null,
    [DescricaoProduto] [nvarchar](max) null,
    [EmitidaDevolucao] [bit] null,
    [FormaIntermediacao] [int] null,
    [ItemSequencia] [int] null,
    [LocalDesembaraco] [nvarchar](max) null,
    [Lote] [nvarchar](max) null,
    [MVA] [money] null,
    [NaoDescontarRoyalties] [tinyint] null,
    [NaoValidarRegraPromocao] [bit] null,
    [NaturezaReceitaPisCofins] [nvarchar](max) null,
    [NumeroAplicacoes] [int] null,
    [NumeroDI] [nvarchar](max) null,
    [NumeroDrawback] [nvarchar](max) null,
    [NumeroRegistroExportacao] [nvarchar](max) null,
    [NumeroSerie] [nvarchar](max) null,
    [NumeroAdicao] [int] null,
    [NumeroSequencialAdicao] [int] null,
    [ObservacoesNF] [nvarchar](max) null,
    [OutrosValoresAdicionaisCompra] [money] null,
    [OutrosValoresComerciaisCompra] [money] null,
    [PercentualAliquotaFCPSTRetidoCompra] [decimal](7, 4) null,
    [PercentualAliquotaICM] [nvarchar](max) null,
    [PercentualAliquotaICMEfetivo] [decimal](5, 2) null,
    [PercentualAliquotaICMSSN] [money] null,
    [PercentualAliquotaIPI] [money] null,
    [PercentualAliquotaSubstituicaoTributariaRetidoCompra] [decimal](5, 2) null,
    [PercentualComissaoVendedor] [money] null,
    [PercentualComissaoGerente] [money] null,
    [PercentualComissaoVendedorAuxiliar] [money] null,
    [PercentualDesconto] [decimal](9, 6) null,
    [PercentualDescontoFinanceiro] [decimal](9, 6) null,
    [PercentualFinanceiro] [money] null,
    [PercentualSubstituicaoTributaria] [money] null,
    [PrecoMinimoLiberado] [bit] null,
    [PrecoPautaICMSST] [decimal](16, 2) null,
    [PrecoTabela] [money] null,
    [PrecoTabelaFlex] [money] null,
    [PrecoVendaBaseAVista] [decimal](20, 8) null,
    [QuantidadeBruta] [money] null,
    [QuantidadeLiquida] [money] not null default 0,
    [QuantidadeLiquidaTributavel] [decimal](15, 4) null,
    [Receituario] [nvarchar](max) null,
    [Safra] [int] null,
    [Servico] [tinyint] null,
    [SituacaoTributaria] [nvarchar](max) null,
    [ST] [nvarchar](max) null,
    [TipoReceituario] [tinyint] null,
    [TipoReducaoICM] [int] null,
    [Topo] [int] null,
    [UFDesembaraco] [nvarchar](max) null,
    [ValorAbatimento] [decimal](15, 2) null,
    [ValorAcrescimo] [money] null,
    [ValorBase] [money] null,
    [ValorBaseICMEfetivo] [decimal](15, 2) null,
    [ValorBaseICMSDesonerado] [decimal](15, 2) null,
    [ValorCDO] [money] null,
    [ValorCOFINS] [money] null,
    [ValorCofinsImportacaoCredito] [money] null,
    [ValorCofinsRetencao] [money] null,
    [ValorCSLL] [money] null,
    [ValorCusto] [money] null,
    [ValorCustoMedio] [money] null,
    [ValorDesconto] [money] null,
    [ValorDescontoProcessoImportacao] [money] null,
    [ValorDescontoUnitario] [money] null,
    [ValorDespesas] [money] null,
    [ValorDespesasImportacao] [money] null,
    [ValorDiferencialAliquota] [money] null,
    [ValorDiferencialAliquotaCompra] [money] null,
    [ValorDiferencialAliquotaUFDestino] [money] null,
    [ValorDiferencialAliquotaUFOrigem] [money] null,
    [ValorFCP] [money] null,
    [ValorFCPICMS] [decimal](15, 2) null,
    [ValorFCPST] [decimal](15, 2) null,
    [ValorFCPSTRetidoCompra] [decimal](15, 2) null,
    [ValorFETHAB] [decimal](15, 2) null,
    [ValorFrete] [money] null,
    [ValorFreteEmbutidoTabelaPreco] [decimal](8, 4) null,
    [ValorGuiaSTCompra] [money] null,
    [ValorGuiaFCPSTCompra] [money] null,
    [ValorICM] [money] null,
    [ValorICMDiferido] [money] null,
    [ValorICMEfetivo] [decimal](15, 2) null,
    [ValorICMOperacao] [money] null,
    [ValorICMSDesonerado] [decimal](15, 2) null,
    [ValorICMSRetidoCompra] [decimal](15, 2) null,
    [ValorICMSSN] [money] null,
    [ValorII] [money] null,
    [ValorIMAFIR] [decimal](15, 2) null,
    [ValorINSS] [money] null,
    [ValorIPI] [money] null,
    [ValorIRRF] [money] null,
    [BaseCalculoIRRF] [money] null,
    [ValorIsentoICM] [money] null,
    [ValorISSQN] [decimal](20, 4) null,
    [ValorOutrasDeducoesNFSE] [money] null,
    [ValorOutrasICM] [money] null,
    [ValorPIS] [money] null,
    [ValorPisRetencao] [money] null,
    [ValorRetISSQN] [money] null,
    [ValorSubstituicaoTributaria] [money] null,
    [ValorSubstituicaoTributariaRetidoCompra] [money] null,
    [ValorTotal] [money] null,
    [ValorTotalDescontoComissao] [money] null,
    [ValorTotalDescontoFinanceiro] [decimal](15, 6) null,
    [ValorTotalTributosEstadual] [money] null,
    [ValorTotalTributosFederal] [money] null,
    [ValorTotalTributosMunicipal] [money] null,
    [ValorUnitario] [decimal](20, 8) null,
    [ValorUnitarioOriginal] [money] null,
    [ValorUnitarioTributavel] [decimal](20, 8) null,
    [ViaTransporte] [int] null,
    [ValorFlex] [decimal](15, 2) null,
    [CodigoTributacaoECF] [nvarchar](max) null,
    [ValorFUNDERSUL] [decimal](15, 2) null,
    [ValorFUNDEMS] [decimal](15, 2) null,
    [PercentualDescontoRegraPromocao] [decimal](5, 2) null,
    [ValorDescontoUnitarioRegraPromocao] [decimal](15, 4) null,
    [ValorSeguro] [decimal](18, 2) null,
    [CodComexProcessos] [int] null,
    [CodComexProcessosProdutos] [int] null,
    [ValorComercial] [decimal](20, 4) null,
    [ValorMedioComercial] [decimal](20, 4) null,
    [ValorBaseCalculoII] [decimal](18, 2) null,
    [ValorDespesaAduaneira] [decimal](18, 2) null,
    [ValorAFRMM] [decimal](18, 2) null,
    [ValorIAGRO] [decimal](15, 2) null,
    [ValorFUNDEINFRA] [decimal](15, 2) null,
    [CodNaturezaOperacaoBonificacaoPedido] [int] null,
    [NrDarIndea] [nvarchar](max) null,
    [NrDarFase] [nvarchar](max) null,
    [CodigoCreditoPresumido] [nvarchar](max) null,
    [PercentualCreditoPresumido] [decimal](18, 2) null,
    [CodigoBeneficioFiscalReducaoBaseCalculo] [nvarchar](max) null,
    [DevolucaoNotaOrigem] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasItensEntregas]') is null create table [dbo].[TAB_NotasItensEntregas] (
    [Cod] [int] not null identity,
    [CodNotasItens] [int] not null default 0,
    [QuantidadeEntregue] [money] not null default 0,
    [QuantidadeEntregar] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasItensLote]') is null create table [dbo].[TAB_NotasItensLote] (
    [Cod] [int] not null,
    [CodNotasItens] [int] not null default 0,
    [Lote] [nvarchar](max) null,
    [Quantidade] [money] not null default 0,
    [Fabricacao] [datetime] null,
    [Validade] [datetime] null,
    [QuantidadeImportar] [money] null,
    [QuantidadeImportarSaldo] [money] null,
    [CodigoBarras] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasItensRateioFreteCTe]') is null create table [dbo].[TAB_NotasItensRateioFreteCTe] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodNotas] [int] null,
    [ValorFrete] [money] null,
    [ValorICMS] [money] null,
    [ValorPIS] [money] null,
    [ValorCOFINS] [money] null,
    [CodNotasReferenciada] [int] null,
    [CodNotasItensReferenciada] [int] not null default 0,
    [CodNotasCTE] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasItensRessarcimentoICMSST]') is null create table [dbo].[TAB_NotasItensRessarcimentoICMSST] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](12, 4) null,
    [CodNotasItensSaida] [int] not null default 0,
    [CodNotasItensCompra] [int] not null default 0,
    [CodNotas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasManifestacaoDestinatario]') is null create table [dbo].[TAB_NotasManifestacaoDestinatario] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [NFeID] [nvarchar](max) null,
    [Data] [datetime] not null,
    [TipoManifestacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NotasReferenciadas]') is null create table [dbo].[TAB_NotasReferenciadas] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodNotas] [int] null,
    [CodNotaOrigem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_NumeracaoDocumentos]') is null create table [dbo].[TAB_NumeracaoDocumentos] (
    [Cod] [int] not null identity,
    [TipoDocumento] [int] not null default 0,
    [CodEmpresas] [int] null,
    [Ano] [int] null,
    [Numero] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Objetos]') is null create table [dbo].[TAB_Objetos] (
    [Cod] [int] not null identity,
    [CodObjetosConfiguracao] [int] null,
    [CodClientes] [int] null,
    [Descricao] [nvarchar](max) null,
    [NumeroSerie] [nvarchar](max) null,
    [Ativo] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ObjetosConfiguracao]') is null create table [dbo].[TAB_ObjetosConfiguracao] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ObjetosConfiguracaoCampos]') is null create table [dbo].[TAB_ObjetosConfiguracaoCampos] (
    [Cod] [int] not null identity,
    [CodObjetosConfiguracao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ObjetosConfiguracaoCheckList]') is null create table [dbo].[TAB_ObjetosConfiguracaoCheckList] (
    [Cod] [int] not null identity,
    [CodObjetosConfiguracao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompra]') is null create table [dbo].[TAB_OrdemCompra] (
    [Cod] [int] not null identity,
    [Status] [int] not null default 0,
    [CodRequisicoesCompras] [int] null,
    [CodFuncionarios] [int] null,
    [CodEmpresas] [int] not null default 0,
    [CodUsuarios] [int] null,
    [Data] [datetime] null,
    [CodCentrosCusto] [int] null,
    [CodSubCentrosCusto] [int] null,
    [DataSolicitacaoAprovacao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompraAcessoExterno]') is null create table [dbo].[TAB_OrdemCompraAcessoExterno] (
    [Cod] [int] not null identity,
    [CodOrdemCompras] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [Token] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompraAprovadoresStatus]') is null create table [dbo].[TAB_OrdemCompraAprovadoresStatus] (
    [Cod] [int] not null identity,
    [CodOrdemCompras] [int] not null default 0,
    [CodGruposAprovacoesFaixasValoresAprovadores] [int] not null default 0,
    [StatusLiberacao] [int] not null default 0,
    [Motivo] [nvarchar](max) null,
    [DataAprovacao] [datetime] null,
    [Ativo] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompraClientes]') is null create table [dbo].[TAB_OrdemCompraClientes] (
    [Cod] [int] not null identity,
    [CodOrdemCompra] [int] null,
    [CodClientes] [int] null,
    [Emails] [nvarchar](max) null,
    [Frete] [money] null,
    [TipoFrete] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    [CondicoesPagamento] [nvarchar](max) null,
    [DataEntrega] [datetime] null,
    [ValorDesconto] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompraItens]') is null create table [dbo].[TAB_OrdemCompraItens] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [CodOrdemCompra] [int] null,
    [CodProdutos] [int] not null default 0,
    [CodProdutosGradeTipo] [int] null,
    [Observacoes] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompraPrecos]') is null create table [dbo].[TAB_OrdemCompraPrecos] (
    [Cod] [int] not null,
    [CodOrdemCompraItens] [int] null,
    [CodClientes] [int] null,
    [Preco] [money] null,
    [IPI] [money] null,
    [ICMS] [money] null,
    [ST] [money] null,
    [Desconto] [money] null,
    [DescontoUnitario] [money] null,
    [DiferencialAliquota] [money] null,
    [Observacao] [nvarchar](max) null,
    [CodPedidosItens] [int] null,
    [NCM] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdemCompraPrecosExterno]') is null create table [dbo].[TAB_OrdemCompraPrecosExterno] (
    [Cod] [int] not null identity,
    [CodOrdemCompraAcessoExterno] [int] not null default 0,
    [CodOrdemCompraItens] [int] not null default 0,
    [ValorUnitario] [money] not null default 0,
    [DescontoPercentual] [money] null,
    [DescontoUnitario] [money] null,
    [IPI] [money] null,
    [ST] [money] null,
    [ICMS] [money] null,
    [NCM] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNew]') is null create table [dbo].[TAB_OrdensServicosNew] (
    [Cod] [int] not null identity,
    [NumeroDAV] [int] null,
    [DataAbertura] [datetime] null,
    [HoraInicial] [nvarchar](max) null,
    [CodFuncionarios] [int] null,
    [CodOrdensServicosNewStatus] [int] null,
    [Observacoes] [nvarchar](max) null,
    [DataImpressaoDAV] [datetime] null,
    [ContadorOrdemOperacaoECFImpressao] [int] null,
    [ValorDesconto] [money] null,
    [ValorFrete] [money] null,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodBancos] [int] null,
    [CodNaturezaOperacao] [int] null,
    [CodCondicoes] [int] null,
    [CodECF] [int] null,
    [Situacao] [nvarchar](max) null,
    [CodOrdensServicosNewTipos] [int] null,
    [KmHs] [decimal](18, 2) null,
    [HorasRotor] [decimal](18, 2) null,
    [CodFuncionariosAuxiliar] [int] null,
    [EnderecoMapa] [nvarchar](max) null,
    [LatitudeLongitude] [nvarchar](max) null,
    [Problema] [nvarchar](max) null,
    [ResolucaoProblema] [nvarchar](max) null,
    [ObservacoesAdicionais] [nvarchar](max) null,
    [MensagemNF] [nvarchar](max) null,
    [HoraFinal] [nvarchar](max) null,
    [DataUltimaAlteracaoStatus] [datetime] null,
    [FormasPagamento] [int] null,
    [IntervaloDias] [nvarchar](max) null,
    [CodigoIntegracaoAuryn] [int] null,
    [NumeroControle] [nvarchar](max) null,
    [DataPrevisao] [datetime] null,
    [CodClientesVeiculos] [int] null,
    [CodObjetos] [int] null,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewArquivos]') is null create table [dbo].[TAB_OrdensServicosNewArquivos] (
    [Cod] [int] not null,
    [CodOrdensServicosNew] [int] null,
    [CodUsuarios] [int] null,
    [Titulo] [nvarchar](max) null,
    [NomeArquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewCheckListObjetos]') is null create table [dbo].[TAB_OrdensServicosNewCheckListObjetos] (
    [Cod] [int] not null identity,
    [CodOrdensServicosNew] [int] null,
    [CodObjetosConfiguracaoCheckList] [int] null,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewConfigurador]') is null create table [dbo].[TAB_OrdensServicosNewConfigurador] (
    [Cod] [int] not null identity,
    [UsarControlePermissaoStatus] [bit] not null default 0,
    [UsarControleStatusFaturamento] [bit] not null default 0,
    [UsarControleEntregaProduto] [bit] not null default 0,
    [UsarControleUsuarioSenhaEntregaEstornoProduto] [bit] not null default 0,
    [QuantidadeViasImpressao] [int] not null default 0,
    [SolicitarComponentesProdutos] [bit] null,
    [SolicitarGradeProdutos] [bit] null,
    [SolicitarTabelaPrecoComposicaoItens] [bit] null,
    [ConsideraValorComposicao] [int] not null default 0,
    [CodTipoDocumentoAdiantamento] [int] not null default 0,
    [CodTipoDocumentoFormasPagamentoAdiantamento] [int] not null default 0,
    [EnviarObservacoesDadosAdicionaisNotaFiscal] [bit] null,
    [UtilizarRegrasPromocoesOS] [bit] null,
    [HabilitarValorPadraoComposicaoProduto] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewInteracoes]') is null create table [dbo].[TAB_OrdensServicosNewInteracoes] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodOrdensServicosNew] [int] null,
    [CodOrdensServicosNewStatus] [int] null,
    [Data] [datetime] null,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewProdutos]') is null create table [dbo].[TAB_OrdensServicosNewProdutos] (
    [Cod] [int] not null,
    [Item] [int] null,
    [CodOrdensServicosNew] [int] null,
    [CodProdutos] [int] null,
    [CodUsuarios] [int] null,
    [Quantidade] [money] null,
    [ValorUnidade] [money] null,
    [ValorTotal] [money] null,
    [DescricaoProdutos] [nvarchar](max) null,
    [PercentualDesconto] [money] null,
    [CodProdutosPrecosTipos] [int] null,
    [CodFuncionarios] [int] null,
    [ObservacaoItens] [nvarchar](max) null,
    [ObservacoesNF] [nvarchar](max) null,
    [CodNotas] [int] null,
    [Complemento] [nvarchar](max) null,
    [DataUltimaAlteracao] [datetime] null,
    [PrecoMinimoLiberado] [bit] null,
    [CodOrdensServicosNewStatus] [int] null,
    [ValorOrcado] [money] null,
    [ValorCusto] [money] null,
    [DataCriacao] [datetime] null,
    [PrecoTabela] [decimal](19, 4) null,
    [CodRegrasPromocoes] [int] null,
    [PercentualDescontoRegraPromocao] [decimal](18, 2) null,
    [ValorDescontoUnitarioRegraPromocao] [decimal](15, 4) null,
    [NaoValidarRegraPromocao] [bit] null,
    [CodRegrasPromocoesItemSemSaldo] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewProdutosCamposEspecificos]') is null create table [dbo].[TAB_OrdensServicosNewProdutosCamposEspecificos] (
    [Cod] [int] not null identity,
    [CodPreVendaItens] [int] null,
    [CodCamposEspecificos] [int] null,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewProdutosComponentes]') is null create table [dbo].[TAB_OrdensServicosNewProdutosComponentes] (
    [Cod] [int] not null identity,
    [CodOrdensServicosNewProdutos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [Quantidade] [decimal](23, 10) not null default 0,
    [Lote] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewProdutosComposicoes]') is null create table [dbo].[TAB_OrdensServicosNewProdutosComposicoes] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](16, 5) null,
    [Tamanho1] [decimal](13, 2) null,
    [Tamanho2] [decimal](13, 2) null,
    [ValorUnitario] [decimal](13, 4) null,
    [ValorTotal] [decimal](13, 2) null,
    [CodOrdensServicosNewProdutos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewProdutosEntregas]') is null create table [dbo].[TAB_OrdensServicosNewProdutosEntregas] (
    [Cod] [int] not null identity,
    [CodOrdensServicosNewProdutos] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewStatus]') is null create table [dbo].[TAB_OrdensServicosNewStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [AtualizaEstoqueDisponivel] [bit] null,
    [AplicaRegraPromocao] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_OrdensServicosNewTipos]') is null create table [dbo].[TAB_OrdensServicosNewTipos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Pedidos]') is null create table [dbo].[TAB_Pedidos] (
    [Cod] [int] not null,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodClientesVisitas] [int] null,
    [CodFuncionarios] [int] null,
    [Tipo] [nvarchar](max) null,
    [Status] [int] null,
    [Situacao] [nvarchar](max) null,
    [Data] [datetime] null,
    [Numero] [bigint] null,
    [CodNaturezaOperacao] [int] null,
    [CodTransportador] [int] null,
    [Desconto] [money] null,
    [DescontoPercentual] [money] null,
    [ValorFrete] [money] null,
    [FormasPagamento] [int] null,
    [CodCondicoes] [int] null,
    [CodBancos] [int] null,
    [Observacoes] [nvarchar](max) null,
    [CodECommerce] [int] null,
    [IntegracaoID] [nvarchar](max) null,
    [CodMobile] [int] null,
    [GUID] [nvarchar](max) null,
    [Descontos] [decimal](18, 2) null,
    [NumeroOrigem] [nvarchar](max) null,
    [TipoFrete] [int] null,
    [IntegradoECommerce] [bit] null,
    [CodClientesEnderecos] [int] null,
    [Texto] [nvarchar](max) null,
    [FormasEnvio] [int] null,
    [ValorTotalProdutos] [decimal](18, 2) null,
    [ValorLiquido] [decimal](18, 2) null,
    [Acrescimo] [decimal](18, 2) null,
    [CodigoRastreioIntegradoEcommerce] [bit] null,
    [PontoReferencia] [nvarchar](max) null,
    [DataEntrega] [datetime] null,
    [DataPrevisaoFaturamento] [datetime] null,
    [Fechado] [tinyint] null,
    [DataFechamento] [datetime] null,
    [CodUsuariosCriacao] [int] null,
    [DataCriacao] [datetime] null,
    [CodUsuariosAlteracao] [int] null,
    [DataAlteracao] [datetime] null,
    [Vencimento] [datetime] null,
    [Acrescimos] [money] null,
    [CodClientesInscricoes] [int] null,
    [BaseCalculoComissao] [decimal](18, 2) null,
    [Bonus] [decimal](18, 2) null,
    [CodCotacaoPrecos] [int] null,
    [DescontoPontualidadeValor] [decimal](18, 2) null,
    [DescontoPontualidadePercentual] [decimal](18, 2) null,
    [QuantidadeVolumes] [int] null,
    [CodExpedicao] [int] null,
    [IntervaloDias] [nvarchar](max) null,
    [TipoEntrega] [tinyint] null,
    [PlacaTransportador] [nvarchar](max) null,
    [DataSaida] [datetime] null,
    [HoraSaida] [nvarchar](max) null,
    [CodPedidosStatusLogistica] [int] null,
    [UFTransportador] [nvarchar](max) null,
    [DescricaoConsumidorFinal] [nvarchar](max) null,
    [NumeroVolumes] [nvarchar](max) null,
    [SequenciaEntrega] [int] null,
    [HoraEmissao] [nvarchar](max) null,
    [MotivoCancelamento] [nvarchar](max) null,
    [ValorFreteCotacao] [decimal](18, 2) null,
    [PesoBruto] [decimal](18, 2) null,
    [PesoLiquido] [decimal](18, 2) null,
    [CodFuncionariosAuxiliar] [int] null,
    [LoteSeparacaoNumero] [int] null,
    [LoteSeparacaoDescricao] [nvarchar](max) null,
    [EspecieVolumes] [nvarchar](max) null,
    [ObservacaoFinanceiroGeral] [nvarchar](max) null,
    [ObservacoesAdicionais] [nvarchar](max) null,
    [CodContratosModelos] [int] null,
    [CodCentrosCusto] [int] null,
    [CodSubCentrosCusto] [int] null,
    [CodClientesCanal] [int] null,
    [CodAtividadesNew] [int] null,
    [CodBandeirasCartao] [int] null,
    [TipoCartao] [tinyint] null,
    [ParcelasCartao] [tinyint] null,
    [IDTransacaoCartao] [nvarchar](max) null,
    [NSUCartao] [nvarchar](max) null,
    [ConfirmouRecebimento] [bit] null,
    [ClienteDevedorLiberado] [bit] null,
    [LimiteCreditoClienteLiberado] [bit] null,
    [DataUltimaIntegracao] [datetime] null,
    [CNPJIntermediador] [nvarchar](max) null,
    [IdentificacaoCadastroIntermediador] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosArquivos]') is null create table [dbo].[TAB_PedidosArquivos] (
    [Cod] [int] not null identity,
    [CodPedidos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosConfiguradorCopia]') is null create table [dbo].[TAB_PedidosConfiguradorCopia] (
    [Cod] [int] not null identity,
    [CodClientes] [int] null,
    [CodEmpresas] [int] not null default 0,
    [CodFuncionarios] [int] null,
    [CodNaturezaOperacao] [int] null,
    [CodNaturezaOperacaoPedidoOrigem] [int] not null default 0,
    [CodEmpresasPedidoOrigem] [int] null,
    [CodProdutosPrecosTipos] [int] null,
    [NaoCopiarValoresDescontosFreteAcrescimos] [bit] null,
    [NaoCopiarObservacoes] [bit] null,
    [FormaPagamento] [int] null,
    [CodMeiosPagamentos] [int] null,
    [CodCondicoesPagamentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosConfiguradorFrete]') is null create table [dbo].[TAB_PedidosConfiguradorFrete] (
    [Cod] [int] not null identity,
    [IntervaloInicialValorPedido] [decimal](18, 2) not null default 0,
    [IntervaloFinalValorPedido] [decimal](18, 2) not null default 0,
    [ValorFrete] [decimal](18, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosFormasPagamento]') is null create table [dbo].[TAB_PedidosFormasPagamento] (
    [cod] [int] not null,
    [BoletoEmissor] [tinyint] null,
    [BoletoProtesto] [tinyint] null,
    [BoletoRegistro] [tinyint] null,
    [ParcelaCartao] [tinyint] null,
    [Tipo] [tinyint] null,
    [TipoCartao] [tinyint] null,
    [TotalParcelasCartao] [tinyint] null,
    [Data] [datetime] null,
    [BoletoAbatimento] [decimal](19, 4) null,
    [BoletoJuros] [decimal](19, 4) null,
    [BoletoMulta] [decimal](19, 4) null,
    [BoletoTaxa] [decimal](19, 4) null,
    [valor] [decimal](19, 4) null,
    [codBancos] [int] null,
    [codBandeirasCartao] [int] null,
    [CodClientesAvalista] [int] null,
    [CodCondicoesPagamentos] [int] null,
    [CodFinanceiroTitulos] [int] null,
    [CodMeiosPagamentos] [int] null,
    [CodPedidos] [int] null,
    [CodUsuarios] [int] null,
    [CreditoCodFinanceiroTitulos] [int] null,
    [BoletoCarteira] [nvarchar](max) null,
    [ChequeBanco] [nvarchar](max) null,
    [ChequeNumero] [nvarchar](max) null,
    [ChequeTitular] [nvarchar](max) null,
    [IDTransacaoCartao] [nvarchar](max) null,
    [NSUCartao] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [ObservacaoFinanceiraParcela] [nvarchar](max) null,
    [TipoCheque] [tinyint] null,
    [IDTransacaoPix] [nvarchar](max) null,
    [PixCopiaCola] [nvarchar](max) null,
    [DataExpiracaoPix] [datetime] null,
    [PixConfirmado] [bit] null,
    primary key ([cod])
);
if object_id(N'[dbo].[TAB_PedidosHistoricoNegociacao]') is null create table [dbo].[TAB_PedidosHistoricoNegociacao] (
    [Cod] [int] not null identity,
    [Texto] [nvarchar](max) null,
    [CodPedidos] [int] not null default 0,
    [Data] [datetime] not null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosInteracoes]') is null create table [dbo].[TAB_PedidosInteracoes] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodPedidos] [int] null,
    [Status] [int] null,
    [Data] [datetime] null,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosItens]') is null create table [dbo].[TAB_PedidosItens] (
    [Cod] [int] not null identity,
    [CodCulturas] [int] null,
    [ValorUnidade] [decimal](16, 8) null,
    [PrecoTabela] [money] null,
    [PrecoTabelaFlex] [money] null,
    [Quantidade] [money] null,
    [QuantidadeEntregue] [decimal](19, 4) null,
    [ValorTotal] [money] null,
    [PercentualDesconto] [decimal](9, 6) null,
    [AliquotaICMS] [decimal](5, 2) null,
    [ValorBaseCalculoICMS] [decimal](15, 2) null,
    [ValorICMS] [decimal](15, 2) null,
    [AliquotaICMSST] [decimal](5, 2) null,
    [ValorBaseCalculoICMST] [decimal](15, 2) null,
    [ValorICMSST] [decimal](15, 2) null,
    [AliquotaICMSFCPST] [decimal](5, 2) null,
    [ValorBaseCalculoICMSFCPST] [decimal](15, 2) null,
    [ValorICMSFCPST] [decimal](15, 2) null,
    [MVA] [decimal](7, 4) null,
    [AliquotaIPI] [decimal](5, 2) null,
    [ValorBaseCalculoIPI] [decimal](15, 2) null,
    [ValorIPI] [decimal](15, 2) null,
    [ValorFreteUnitario] [decimal](15, 2) null,
    [ValorDescontoUnitarioRegraPromocao] [decimal](15, 4) null,
    [Altura] [money] null,
    [Largura] [money] null,
    [Comprimento] [money] null,
    [QuantidadeMedidas] [money] null,
    [CodPedidos] [int] null,
    [CodRegrasICMS] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutosFormulacoes] [int] not null default 0,
    [CodRegrasPromocoes] [int] null,
    [CodProdutos] [int] null,
    [CodEquipamentos] [int] null,
    [CodReceitaDiagnosticos] [int] null,
    [Item] [int] not null default 0,
    [CodRegrasPromocoesItemSemSaldo] [int] null,
    [NaoValidarRegraPromocao] [bit] null,
    [PercentualDescontoRegraPromocao] [decimal](18, 2) null,
    [ValorDescontoUnitario] [decimal](18, 2) null,
    [CodProdutosPrecosTipos] [int] null,
    [CFOP] [nvarchar](max) null,
    [CSOSN] [nvarchar](max) null,
    [ValorDifal] [decimal](18, 2) null,
    [AliquotaICMSDiferido] [decimal](18, 2) null,
    [ValorICMSDesonerado] [decimal](18, 2) null,
    [ValorAbatimento] [decimal](18, 2) null,
    [BaseCalculoICMSDesonerado] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosItensComponentes]') is null create table [dbo].[TAB_PedidosItensComponentes] (
    [Cod] [int] not null identity,
    [Quantidade] [numeric](23, 10) null,
    [CodPedidosItens] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [Lote] [nvarchar](max) null,
    [Imprimir] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosItensFasesObra]') is null create table [dbo].[TAB_PedidosItensFasesObra] (
    [Cod] [int] not null identity,
    [CodPedidosItens] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [CodPavimento] [int] null,
    [CodFase] [int] null,
    [CodSubFase] [int] null,
    [Quantidade] [numeric](23, 10) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosItensLote]') is null create table [dbo].[TAB_PedidosItensLote] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [CodPedidosItens] [int] null,
    [Lote] [nvarchar](max) null,
    [Fabricacao] [datetime] null,
    [Validade] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosPreVenda]') is null create table [dbo].[TAB_PedidosPreVenda] (
    [Cod] [int] not null identity,
    [CodPedidos] [int] not null default 0,
    [CodPreVenda] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosRupturas]') is null create table [dbo].[TAB_PedidosRupturas] (
    [Cod] [int] not null identity,
    [CodPedidos] [int] null,
    [CodProdutos] [int] null,
    [Quantidade] [decimal](19, 4) null,
    [ValorUnitario] [decimal](19, 4) null,
    [CodProdutosPrecosTipos] [int] null,
    [Inativo] [bit] null,
    [PrecoTabela] [decimal](19, 4) null,
    [AdicionadoPedidos] [bit] null,
    [CodClientesPrecosEspecifico] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosStatus]') is null create table [dbo].[TAB_PedidosStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Disponivel] [bit] null,
    [AplicaRegraPromocao] [bit] null,
    [PermiteGerarFinanceiroFormasPagamento] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PedidosStatusLogistica]') is null create table [dbo].[TAB_PedidosStatusLogistica] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PeriodoLancamentosDatas]') is null create table [dbo].[TAB_PeriodoLancamentosDatas] (
    [Cod] [int] not null identity,
    [Data] [datetime] not null,
    [Usuarios] [bit] not null default 0,
    [Administradores] [bit] not null default 0,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PeriodosPremiacoesProdutos]') is null create table [dbo].[TAB_PeriodosPremiacoesProdutos] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PixConfirmadoWebhook]') is null create table [dbo].[TAB_PixConfirmadoWebhook] (
    [Cod] [int] not null identity,
    [IDTransacaoPix] [nvarchar](max) null,
    [Valor] [decimal](18, 2) null,
    [Data] [datetime] not null,
    [CpfCnpjPagador] [nvarchar](max) null,
    [NomePagador] [nvarchar](max) null,
    [CodBancos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PosicaoObjetos]') is null create table [dbo].[TAB_PosicaoObjetos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Premiacoes]') is null create table [dbo].[TAB_Premiacoes] (
    [Cod] [int] not null identity,
    [ValorPremiacao] [decimal](15, 2) null,
    [CodPeriodosPremiacoesProdutos] [int] not null default 0,
    [CodNiveisPremiacoes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVenda]') is null create table [dbo].[TAB_PreVenda] (
    [CodNotas] [int] null,
    [Cod] [int] not null identity,
    [NumeroDAV] [int] null,
    [Data] [datetime] null,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodFuncionarios] [int] null,
    [Status] [int] null,
    [Situacao] [nvarchar](max) null,
    [DataInclusaoStatus] [datetime] null,
    [Observacoes] [nvarchar](max) null,
    [DataImpressaoDAV] [datetime] null,
    [ContadorOrdemOperacaoECFImpressao] [int] null,
    [ValorFrete] [money] null,
    [TotalVenda] [money] null,
    [ValorDesconto] [money] null,
    [CodMotivoCancelamento] [int] not null default 0,
    [CodECF] [int] null,
    [CodNaturezaOperacao] [int] null,
    [NumeroOrigem] [nvarchar](max) null,
    [DescricaoConsumidorFinal] [nvarchar](max) null,
    [CodigoRastreioIntegradoEcommerce] [bit] null,
    [DataUltimaIntegracao] [datetime] null,
    [MotivoCancelamento] [nvarchar](max) null,
    [DataUltimaAlteracao] [datetime] null,
    [CodUsuariosUltimaAlteracao] [int] null,
    [TAB_Funcionarios_Cod] [int] null,
    [NumeroControle] [nvarchar](max) null,
    [Emitido] [bit] null,
    [Entregue] [nvarchar](1) null,
    [Modelo] [nvarchar](3) null,
    [VendaReservada] [bit] null,
    [CodTerminalVendaReservada] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaArquivos]') is null create table [dbo].[TAB_PreVendaArquivos] (
    [Cod] [int] not null identity,
    [CodPreVenda] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaConfigurador]') is null create table [dbo].[TAB_PreVendaConfigurador] (
    [Cod] [int] not null identity,
    [FormulaColunaEstoque] [nvarchar](100) null,
    [UtilizarRegrasPromocoesPreVenda] [bit] null,
    [UtilizaPassagemStatusAutomatica] [bit] null,
    [FaturarPeloValorBruto] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaConfiguradorPrecos]') is null create table [dbo].[TAB_PreVendaConfiguradorPrecos] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodTabelaPreco1] [int] null,
    [CodTabelaPreco2] [int] null,
    [CodTabelaPreco3] [int] null,
    [CodTabelaPreco4] [int] null,
    [CodTabelaPreco5] [int] null,
    [CodTabelaPreco6] [int] null,
    [CodTabelaPreco7] [int] null,
    [CodTabelaPrecoMinimo] [int] null,
    [CodTabelaPrecoInclusaoAutomaticaProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaConfiguradorStatus]') is null create table [dbo].[TAB_PreVendaConfiguradorStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Disponivel] [bit] null,
    [AplicaRegraPromocao] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaDevolucao]') is null create table [dbo].[TAB_PreVendaDevolucao] (
    [Cod] [int] not null identity,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaDevolucaoItens]') is null create table [dbo].[TAB_PreVendaDevolucaoItens] (
    [Cod] [int] not null identity,
    [CodPreVendaDevolucao] [int] not null default 0,
    [CodPreVenda] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaFormasPagamento]') is null create table [dbo].[TAB_PreVendaFormasPagamento] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [CodPreVenda] [int] null,
    [Tipo] [int] null,
    [CodBancos] [int] null,
    [CodBandeirasCartao] [int] null,
    [CodMeiosPagamentos] [int] null,
    [NSU] [nvarchar](max) null,
    [Data] [datetime] null,
    [ParcelaCartao] [tinyint] null,
    [TotalParcelaCartao] [tinyint] null,
    [TipoCartao] [tinyint] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaInteracoes]') is null create table [dbo].[TAB_PreVendaInteracoes] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodPreVenda] [int] null,
    [Data] [datetime] null,
    [Status] [int] null,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaItens]') is null create table [dbo].[TAB_PreVendaItens] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [Preco] [money] null,
    [Total] [money] null,
    [DescontoPercentual] [money] null,
    [DescontoValor] [money] null,
    [AcrescimoValor] [money] null,
    [AliquotaICMS] [decimal](5, 2) null,
    [ValorBaseCalculoICMS] [decimal](15, 2) null,
    [ValorICMS] [decimal](15, 2) null,
    [AliquotaICMSST] [decimal](5, 2) null,
    [ValorBaseCalculoICMST] [decimal](15, 2) null,
    [ValorICMSST] [decimal](15, 2) null,
    [AliquotaICMSFCPST] [decimal](5, 2) null,
    [ValorBaseCalculoICMSFCPST] [decimal](15, 2) null,
    [ValorICMSFCPST] [decimal](15, 2) null,
    [MVA] [decimal](7, 4) null,
    [AliquotaIPI] [decimal](5, 2) null,
    [ValorBaseCalculoIPI] [decimal](15, 2) null,
    [ValorIPI] [decimal](15, 2) null,
    [ValorDescontoUnitarioRegraPromocao] [decimal](15, 4) null,
    [CodRegrasICMS] [int] null,
    [CodRegrasPromocoes] [int] null,
    [CodPreVenda] [int] null,
    [CodProdutos] [int] null,
    [CodEmpresas] [int] null,
    [CodRegrasPromocoesItemSemSaldo] [int] null,
    [CodUsuarios] [int] null,
    [NaoValidarRegraPromocao] [bit] null,
    [PercentualDescontoRegraPromocao] [decimal](18, 2) null,
    [CodTabelaPreco] [int] null,
    [CST] [nvarchar](max) null,
    [CFOP] [nvarchar](max) null,
    [CSOSN] [nvarchar](max) null,
    [ValorDifal] [decimal](18, 2) null,
    [AliquotaICMSDiferido] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaItensCamposEspecificos]') is null create table [dbo].[TAB_PreVendaItensCamposEspecificos] (
    [Cod] [int] not null identity,
    [CodCamposEspecificos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_PreVendaItensLote]') is null create table [dbo].[TAB_PreVendaItensLote] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [CodPreVendaItens] [int] null,
    [Lote] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProcessoClassificacaoSementes]') is null create table [dbo].[TAB_ProcessoClassificacaoSementes] (
    [Cod] [int] not null identity,
    [LeituraInicial] [decimal](15, 2) null,
    [LeituraFinal] [decimal](15, 2) null,
    [PesoTotal] [decimal](15, 2) null,
    [Producao] [decimal](15, 2) null,
    [QuebraTotal] [decimal](5, 2) null,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodClientesInscricoes] [int] not null default 0,
    [CodEmbalagens] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProcessosComponentes]') is null create table [dbo].[TAB_ProcessosComponentes] (
    [Cod] [int] not null identity,
    [CodMaquinas] [int] null,
    [CodProcessos] [int] null,
    [CodProdutosComponentes] [int] null,
    [Seq] [int] null,
    [TempoOperacao] [bigint] null,
    [TempoPreparo] [bigint] null,
    [TempoSetup] [bigint] null,
    [Ferramenta] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Producao]') is null create table [dbo].[TAB_Producao] (
    [Cod] [int] not null identity,
    [QuantidadeProdutoPronto] [money] null,
    [CodEmpresas] [int] null,
    [CodProdutoPronto] [int] null,
    [CodProducaoStatus] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducaoLote]') is null create table [dbo].[TAB_ProducaoLote] (
    [Cod] [int] not null identity,
    [CodProducao] [int] null,
    [CodUsuarios] [int] null,
    [Lote] [nvarchar](max) null,
    [Quantidade] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducaoStatus]') is null create table [dbo].[TAB_ProducaoStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Producoes]') is null create table [dbo].[TAB_Producoes] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [CodEmpresas] [int] null,
    [CodProdutosFormulacoes] [int] null,
    [CodProducoesStatus] [int] null,
    [CodProdutos] [int] null,
    [Situacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesComponentes]') is null create table [dbo].[TAB_ProducoesComponentes] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](23, 10) null,
    [CustoMedio] [decimal](20, 8) null,
    [CodProducoes] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesComponentesLote]') is null create table [dbo].[TAB_ProducoesComponentesLote] (
    [Cod] [int] not null identity,
    [Quantidade] [numeric](23, 10) null,
    [CodProducoesComponentes] [int] null,
    [Lote] [nvarchar](max) null,
    [Fabricacao] [datetime] null,
    [Validade] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesCoprodutosSubprodutos]') is null create table [dbo].[TAB_ProducoesCoprodutosSubprodutos] (
    [Cod] [int] not null identity,
    [CodProducoes] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutos] [int] null,
    [Quantidade] [money] null,
    [CustoMedio] [decimal](20, 8) null,
    [Safra] [int] null,
    [TAB_Producoes_Cod] [int] null,
    [TAB_Produtos_Cod] [int] null,
    [TAB_Usuarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesCoprodutosSubprodutosLote]') is null create table [dbo].[TAB_ProducoesCoprodutosSubprodutosLote] (
    [Cod] [int] not null identity,
    [CodProducoesCoprodutosSubprodutos] [int] null,
    [Lote] [nvarchar](max) null,
    [Quantidade] [money] null,
    [Fabricacao] [datetime] null,
    [Validade] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesLote]') is null create table [dbo].[TAB_ProducoesLote] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [CodProducoes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesPedidosItens]') is null create table [dbo].[TAB_ProducoesPedidosItens] (
    [Cod] [int] not null identity,
    [CodProducoes] [int] null,
    [CodPedidosItens] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementes]') is null create table [dbo].[TAB_ProducoesSementes] (
    [Cod] [int] not null identity,
    [DataCriacao] [datetime] null,
    [Situacao] [nvarchar](1) null,
    [Safra] [smallint] null,
    [ValorCustoTotal] [decimal](15, 2) null,
    [Quantidade] [decimal](12, 3) null,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodClientesLaboratorio] [int] null,
    [CodProducoesSementesStatus] [int] null,
    [CodProdutosFormulacoes] [int] null,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementesEtapas]') is null create table [dbo].[TAB_ProducoesSementesEtapas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [AtualizaDisponivel] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementesInsumos]') is null create table [dbo].[TAB_ProducoesSementesInsumos] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [ValorUnitario] [decimal](18, 2) null,
    [Lote] [nvarchar](30) null,
    [Quantidade] [decimal](20, 8) null,
    [QuantidadeDescarte] [decimal](19, 4) null,
    [CodProducoesSementes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementesItens]') is null create table [dbo].[TAB_ProducoesSementesItens] (
    [Cod] [int] not null identity,
    [Lote] [nvarchar](30) null,
    [Quantidade] [decimal](12, 3) null,
    [CodProducoesSementes] [int] null,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementesItensEtapas]') is null create table [dbo].[TAB_ProducoesSementesItensEtapas] (
    [Cod] [int] not null identity,
    [Tipo] [nvarchar](1) null,
    [Quantidade] [decimal](12, 3) null,
    [CodProducoesSementesEtapas] [int] null,
    [CodProducoesSementesItens] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementesItensInscricoesCampos]') is null create table [dbo].[TAB_ProducoesSementesItensInscricoesCampos] (
    [Cod] [int] not null identity,
    [CodProducoesSementesItens] [int] not null default 0,
    [CodInscricoesCampos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesSementesStatus]') is null create table [dbo].[TAB_ProducoesSementesStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProducoesStatus]') is null create table [dbo].[TAB_ProducoesStatus] (
    [Cod] [int] not null identity,
    [AtualizarEstoqueDisponivelProdutoASerProduzido] [bit] null,
    [AtualizarEstoqueDisponivelComponentes] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Produtos]') is null create table [dbo].[TAB_Produtos] (
    [Cod] [int] not null identity,
    [Receituario] [bit] null,
    [IntegrarLivroReceitaSiga] [bit] null,
    [RegistroMinisterio] [nvarchar](max) null,
    [TipoImpressaoTermoDefensivo] [int] null,
    [ListServLC116] [nvarchar](max) null,
    [RegistradoAnvisa] [bit] null,
    [CodigoContribuicaoSocial] [nvarchar](max) null,
    [CSTPisEntrada] [nvarchar](max) null,
    [CSTCofinsEntrada] [nvarchar](max) null,
    [CodTipoCreditoPisCofins] [nvarchar](max) null,
    [NaturezaReceitaPisCofins] [nvarchar](max) null,
    [BaseCalculoCreditoPisCofins] [nvarchar](max) null,
    [PesoBruto] [money] null,
    [PercentualIPI] [money] null,
    [PesoSaco] [money] null,
    [PesoLiquido] [money] null,
    [Peso] [money] null,
    [CustoCotacaoLiquido] [money] null,
    [QuantidadeCompra] [money] null,
    [QuantidadeVenda] [money] null,
    [PercentualDescontoMaximoPrecos] [money] null,
    [PercentualCorrecaoPrecos] [money] null,
    [Altura] [money] null,
    [Largura] [money] null,
    [Comprimento] [money] null,
    [Cubagem] [money] null,
    [AliquotaISSQN] [money] null,
    [AliquotaIRRF] [money] null,
    [MVA] [money] null,
    [AliquotaPIS] [money] null,
    [AliquotaCOFINS] [money] null,
    [BaseCalculoST] [money] null,
    [ConversorUnidadeVolumeEmbalagem] [money] null,
    [NaoConverterQuantidadeEmbalagem] [bit] null,
    [PrecoPauta] [money] null,
    [TaxaCDO] [money] null,
    [QuantidadeProdutosEmbalagem] [money] null,
    [TaxaFETHAB] [decimal](7, 4) null,
    [TaxaIMAFIR] [decimal](7, 4) null,
    [ConversorUnidadeTributavel] [decimal](15, 5) null,
    [CodigoANP] [nvarchar](9) null,
    [TaxaFUNDERSUL] [decimal](7, 4) null,
    [TaxaFUNDEMS] [decimal](7, 4) null,
    [TaxaIAGRO] [decimal](7, 4) null,
    [TaxaFUNDEINFRA] [decimal](7, 4) null,
    [CodProdutosMarcas] [int] null,
    [CodCamposEspecificosConfiguradorVenda] [int] not null default 0,
    [CodProdutosGrupos] [int] null,
    [CodProdutosCategoriaFiscal] [int] not null default 0,
    [CodProdutoPai] [int] null,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] null,
    [PermiteVendaFracionada] [int] null,
    [UnidadeVendaEmbalagem] [nvarchar](max) null,
    [CodigoTipoServicoEFDReinf] [int] null,
    [AliquotaImpostoImportacao] [decimal](18, 2) null,
    [CertificadoInmetro] [nvarchar](max) null,
    [CodCategorias] [int] null,
    [CodExterno] [int] null,
    [CodProdutosGrade] [int] null,
    [ControlarGrade] [int] null,
    [ControlarLote] [int] null,
    [DataCadastro] [datetime] null,
    [DataUltimaAlteracao] [datetime] null,
    [DescricaoReduzida] [nvarchar](max) null,
    [GrupoSimilaridade] [nvarchar](max) null,
    [KitProdutos] [bit] null,
    [NCM] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    [PermiteAlterarDescricao] [bit] null,
    [PrincipioAtivo] [nvarchar](max) null,
    [Referencia] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    [UnidadeCompra] [nvarchar](max) null,
    [UnidadeVenda] [nvarchar](max) null,
    [ValidadeCertificadoInmetro] [datetime] null,
    [CEST] [nvarchar](max) null,
    [Origem] [tinyint] null,
    [PisCofins] [tinyint] null,
    [CSTPisSaida] [nvarchar](max) null,
    [CSTCofinsSaida] [nvarchar](max) null,
    [CalcularISSQN] [bit] null,
    [ProdutoControlado] [bit] null,
    [BaseICM] [money] null,
    [AliquotaICM] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosAgrotoxicos]') is null create table [dbo].[TAB_ProdutosAgrotoxicos] (
    [Cod] [int] not null,
    [CodUsuarios] [int] null,
    [ArquivoFichaEmergencia] [nvarchar](max) null,
    [DataArquivoFichaEmergencia] [datetime] null,
    [NumeroONU] [nvarchar](max) null,
    [ClassificacaoToxicologica] [nvarchar](max) null,
    [ClasseRisco] [nvarchar](max) null,
    [SubClasse] [nvarchar](max) null,
    [GrupoEmbalagens] [nvarchar](max) null,
    [Complemento] [nvarchar](max) null,
    [DescricaoOnu] [nvarchar](max) null,
    [QuantidadeEmbalagensLimitada] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosAgrotoxicosIntegracoes]') is null create table [dbo].[TAB_ProdutosAgrotoxicosIntegracoes] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    [TipoIntegracao] [int] not null default 0,
    [CodigoIntegracao] [int] not null default 0,
    [DescricaoIntegracao] [nvarchar](max) null,
    [CodigoVolumeEmbalagem] [int] null,
    [DescricaoVolumeEmbalagem] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosAlteracoes]') is null create table [dbo].[TAB_ProdutosAlteracoes] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    [DescricaoAnterior] [nvarchar](max) null,
    [DataInicial] [datetime] not null,
    [DataFinal] [datetime] not null,
    [DataSped] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosAplicacoes]') is null create table [dbo].[TAB_ProdutosAplicacoes] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [CodAplicacoes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosCategoriaFiscal]') is null create table [dbo].[TAB_ProdutosCategoriaFiscal] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosCodigoBarra]') is null create table [dbo].[TAB_ProdutosCodigoBarra] (
    [Cod] [int] not null identity,
    [CodigoBarra] [nvarchar](max) null,
    [CodUsuarios] [int] null,
    [CodProdutosGradeTipo] [int] null,
    [CodProdutos] [int] null,
    [Tipo] [tinyint] null,
    [DataUltimaAlteracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosCodigosBeneficioFiscal]') is null create table [dbo].[TAB_ProdutosCodigosBeneficioFiscal] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [CodigoBeneficioFiscal] [nvarchar](max) null,
    [UF] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosComponentes]') is null create table [dbo].[TAB_ProdutosComponentes] (
    [Cod] [int] not null,
    [CodProdutos] [int] null,
    [CodComponentes] [int] null,
    [Quantidade] [numeric](23, 10) null,
    [Observacoes] [nvarchar](max) null,
    [CodUsuarios] [int] null,
    [PercentualPerda] [money] null,
    [TAB_Produtos_Cod] [int] null,
    [TAB_Produtos_Componentes_Cod] [int] null,
    [TAB_Usuarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosDosagens]') is null create table [dbo].[TAB_ProdutosDosagens] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [CodCulturas] [int] null,
    [Dose] [decimal](18, 2) null,
    [CodTiposAplicacaoAgrotoxicos] [int] null,
    [TAB_Culturas_Cod] [int] null,
    [TAB_Produtos_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosECommerce]') is null create table [dbo].[TAB_ProdutosECommerce] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    [ErroIntegracao] [nvarchar](1000) null,
    [CodECommerce] [int] not null default 0,
    [CodEcommerceCategorias] [int] null,
    [CodECommerceDestaquesPortal] [int] null,
    [CodProdutos] [int] not null default 0,
    [CodigoProdutoIntegracao] [nvarchar](max) null,
    [CodigoVarianteIntegracao] [nvarchar](max) null,
    [DataIntegracao] [datetime] null,
    [UrlVideo] [nvarchar](max) null,
    [PalavrasChaves] [nvarchar](max) null,
    [CodigoCategoriasIntegracaoAdicionais] [nvarchar](max) null,
    [Modelo] [nvarchar](max) null,
    [ItensInclusos] [nvarchar](max) null,
    [TipoGarantia] [int] null,
    [TipoGarantiaPeriodo] [int] null,
    [TempoGarantia] [int] null,
    [IntegrarApenasCatalogos] [bit] null,
    [CodigoCategoriasIntegracao] [nvarchar](max) null,
    [TipoAnuncioIntegracao] [nvarchar](max) null,
    [JsonAtributosCategoria] [nvarchar](max) null,
    [StatusAnuncioIntegracao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosEcommerceAnuncios]') is null create table [dbo].[TAB_ProdutosEcommerceAnuncios] (
    [Cod] [int] not null identity,
    [CodProdutosEcommerce] [int] not null default 0,
    [CodProdutoIntegracao] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [Preco] [decimal](18, 2) not null default 0,
    [TipoAnuncioIntegracao] [nvarchar](max) null,
    [StatusAnuncioIntegracao] [nvarchar](max) null,
    [Excluir] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosEcommerceAnunciosVariantes]') is null create table [dbo].[TAB_ProdutosEcommerceAnunciosVariantes] (
    [Cod] [int] not null identity,
    [CodProdutosEcommerceAnuncios] [int] not null default 0,
    [CodVarianteIntegracao] [nvarchar](max) null,
    [CodProdutosGradeTipo] [int] not null default 0,
    [DataIntegracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosECommerceCatalogos]') is null create table [dbo].[TAB_ProdutosECommerceCatalogos] (
    [Cod] [int] not null identity,
    [CodProdutosECommerce] [int] not null default 0,
    [CodProdutosGradeTipo] [int] null,
    [CodigoCatalogoIntegracao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosECommerceGrade]') is null create table [dbo].[TAB_ProdutosECommerceGrade] (
    [Cod] [int] not null identity,
    [CodEcommerce] [int] not null default 0,
    [CodProdutosGrade] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosECommerceGradeTipo]') is null create table [dbo].[TAB_ProdutosECommerceGradeTipo] (
    [Cod] [int] not null identity,
    [CodEcommerce] [int] not null default 0,
    [CodProdutosGradeTipo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosEcommerceImagens]') is null create table [dbo].[TAB_ProdutosEcommerceImagens] (
    [Cod] [int] not null identity,
    [CodProdutosImagens] [int] null,
    [CodProdutosEcommerce] [int] null,
    [CodProdutos] [int] null,
    [CodigoEcommerceIntegracao] [int] null,
    [NomeArquivo] [nvarchar](max) null,
    [URLImagem] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosECommerceVariantes]') is null create table [dbo].[TAB_ProdutosECommerceVariantes] (
    [Cod] [int] not null identity,
    [CodProdutosGradeTipo] [int] null,
    [CodProdutosECommerce] [int] not null default 0,
    [CodigoVarianteIntegracao] [nvarchar](max) null,
    [DataIntegracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosEstoque]') is null create table [dbo].[TAB_ProdutosEstoque] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] null,
    [CodProdutos] [int] not null default 0,
    [Lote] [nvarchar](max) null,
    [NumeroSerie] [nvarchar](max) null,
    [TipoEstoque] [tinyint] null,
    [EstoqueAnterior] [money] null,
    [EstoqueAtual] [money] null,
    [EstoqueMinimo] [money] null,
    [EstoqueMaximo] [decimal](18, 2) null,
    [CustoAnterior] [decimal](20, 8) null,
    [Custo] [decimal](20, 8) null,
    [CustoMedioAnterior] [decimal](20, 8) null,
    [CustoMedio] [decimal](20, 8) null,
    [CustoBaseAVista] [decimal](20, 8) null,
    [DataCustoBaseAVista] [datetime] null,
    [CustoCotacaoBruto] [money] null,
    [CustoCotacaoIPI] [decimal](20, 8) null,
    [CustoCotacaoICMS] [decimal](20, 8) null,
    [CustoCotacaoFrete] [decimal](20, 8) null,
    [CustoCotacaoLiquido] [decimal](20, 8) null,
    [CustoCotacaoVariacao] [decimal](20, 8) null,
    [DataAquisicao] [datetime] null,
    [LocalEstoque] [nvarchar](max) null,
    [DataUltimaAlteracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosFormacaoPrecos]') is null create table [dbo].[TAB_ProdutosFormacaoPrecos] (
    [Cod] [int] not null identity,
    [ICMS] [decimal](5, 2) null,
    [PisCofins] [decimal](5, 2) null,
    [Comissao] [decimal](5, 2) null,
    [DespesasAdministrativas] [decimal](5, 2) null,
    [Margem] [decimal](5, 2) null,
    [CodEmpresas] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosFormulacoes]') is null create table [dbo].[TAB_ProdutosFormulacoes] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [CodUsuarios] [int] null,
    [Descricao] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [Padrao] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosFormulacoesComponentes]') is null create table [dbo].[TAB_ProdutosFormulacoesComponentes] (
    [Cod] [int] not null identity,
    [CodComponentes] [int] not null default 0,
    [CodProdutos] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutosFormulacoes] [int] not null default 0,
    [Quantidade] [numeric](23, 10) not null default 0,
    [PercentualPerda] [money] not null default 0,
    [CalcularQuantidadePorUnidade] [bit] not null default 0,
    [ArredondarQuantidade] [bit] not null default 0,
    [Ordem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosFornecedores]') is null create table [dbo].[TAB_ProdutosFornecedores] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosFornecedoresAssociar]') is null create table [dbo].[TAB_ProdutosFornecedoresAssociar] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [CodClientes] [int] null,
    [CodEmpresas] [int] null,
    [CodProdutosAssociar] [nvarchar](max) null,
    [Multiplicador] [decimal](19, 4) null,
    [CodigoBarras] [nvarchar](max) null,
    [Divisor] [decimal](19, 4) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosGrade]') is null create table [dbo].[TAB_ProdutosGrade] (
    [Cod] [int] not null identity,
    [DataUltimaAlteracao] [datetime] null,
    [Ativo] [bit] null,
    [Descricao] [nvarchar](max) null,
    [DescricaoLinha] [nvarchar](max) null,
    [DescricaoColuna] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosGradeTipo]') is null create table [dbo].[TAB_ProdutosGradeTipo] (
    [Cod] [int] not null identity,
    [DataUltimaAlteracao] [datetime] null,
    [OrdemLinha] [int] null,
    [OrdemColuna] [int] null,
    [CodProdutosGrade] [int] null,
    [AtivoLinha] [bit] null,
    [AtivoColuna] [bit] null,
    [Linha] [nvarchar](max) null,
    [Coluna] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosGradeTipoCodigosExterno]') is null create table [dbo].[TAB_ProdutosGradeTipoCodigosExterno] (
    [Cod] [int] not null identity,
    [CodigoExterno] [nvarchar](max) null,
    [CodProdutosGradeTipo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosGraos]') is null create table [dbo].[TAB_ProdutosGraos] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    [CodEspeciesSementes] [int] null,
    [CodCulturas] [int] null,
    [Umidade] [tinyint] null,
    [Impureza] [tinyint] null,
    [Danificado] [tinyint] null,
    [Quebrado] [tinyint] null,
    [Esverdeado] [tinyint] null,
    [Ardido] [tinyint] null,
    [Descolorido] [tinyint] null,
    [Chocho] [tinyint] null,
    [Pipoquinha] [tinyint] null,
    [Secagem] [tinyint] null,
    [Limpeza] [tinyint] null,
    [QuebraTecnica] [tinyint] null,
    [Frete] [tinyint] null,
    [TaxaArmazenagem] [tinyint] null,
    [DescontoOpcional1] [tinyint] null,
    [DescontoOpcional2] [tinyint] null,
    [DescontoOpcional3] [tinyint] null,
    [DescontoOpcional4] [tinyint] null,
    [DescontoOpcional5] [tinyint] null,
    [DescontoOpcional6] [tinyint] null,
    [DescontoOpcional7] [tinyint] null,
    [DescontoOpcional8] [tinyint] null,
    [DescontoOpcional9] [tinyint] null,
    [DescontoOpcional10] [tinyint] null,
    [DescontoOpcional11] [tinyint] null,
    [NomeDescontoOpcional1] [nvarchar](max) null,
    [NomeDescontoOpcional2] [nvarchar](max) null,
    [NomeDescontoOpcional3] [nvarchar](max) null,
    [NomeDescontoOpcional4] [nvarchar](max) null,
    [NomeDescontoOpcional5] [nvarchar](max) null,
    [NomeDescontoOpcional6] [nvarchar](max) null,
    [NomeDescontoOpcional7] [nvarchar](max) null,
    [NomeDescontoOpcional8] [nvarchar](max) null,
    [NomeDescontoOpcional9] [nvarchar](max) null,
    [NomeDescontoOpcional10] [nvarchar](max) null,
    [NomeDescontoOpcional11] [nvarchar](max) null,
    [Cultivar] [nvarchar](max) null,
    [PercentualTaxaQuebraTecnicaDiariaPeso] [decimal](10, 6) null,
    [ValorTaxaArmazenagemDiariaSC] [decimal](10, 6) null,
    [TaxaArmazenagemDevolucao] [decimal](18, 2) null,
    [TaxaArmazenagemDevolucaoVariavel] [bit] null,
    [ValorTaxaArmazenagemDevolucaoVariavel] [decimal](18, 2) null,
    [CodMoedas] [int] null,
    [CodCulturasTiposGrao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosGrupos]') is null create table [dbo].[TAB_ProdutosGrupos] (
    [Cod] [int] not null identity,
    [BloquearVendasQuantidadesDiferentesEmbalagem] [bit] not null default 0,
    [UtilizaControleDeEmbalagens] [bit] not null default 0,
    [Classificacao] [tinyint] null,
    [NaoIntegrarMobile] [bit] null,
    [PercentualDescontoMaximo] [money] null,
    [PercentualCorrecaoPrecos] [money] null,
    [CodGrupoPai] [int] null,
    [CodAgendamentoEntregaTiposPadrao] [int] null,
    [Nivel] [nvarchar](max) null,
    [NivelPosicao] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [CalculoCusto] [int] null,
    [Familia] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosICMS]') is null create table [dbo].[TAB_ProdutosICMS] (
    [Cod] [int] not null identity,
    [UF] [nvarchar](max) null,
    [Base] [money] null,
    [Aliquota] [money] null,
    [AliquotaFCPICMS] [decimal](6, 4) null,
    [MVA] [money] null,
    [AliquotaICMDiferido] [money] null,
    [CodEmpresas] [int] null,
    [CodICMMensagem] [int] null,
    [CodMensagensDocumentos] [int] null,
    [CodProdutos] [int] not null default 0,
    [Estado] [nvarchar](max) null,
    [CST] [nvarchar](max) null,
    [CSOSN] [nvarchar](max) null,
    [CFOP] [nvarchar](max) null,
    [AliquotaInterna] [decimal](18, 2) null,
    [CodigoBeneficioFiscal] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosICMSSTPautaFiscal]') is null create table [dbo].[TAB_ProdutosICMSSTPautaFiscal] (
    [Cod] [int] not null identity,
    [PrecoPauta] [money] null,
    [UF] [nvarchar](2) null,
    [PercentualPrecoPauta] [money] null,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosICMSSTRetidoAnteriormente]') is null create table [dbo].[TAB_ProdutosICMSSTRetidoAnteriormente] (
    [Cod] [int] not null identity,
    [PercentualAliquotaICMSSTRetidoCompra] [decimal](5, 2) null,
    [ValorICMSRetidoCompra] [decimal](15, 2) null,
    [ValorICMSSTRetidoCompra] [decimal](15, 2) null,
    [ValorBaseCalculoICMSSTRetidoCompra] [decimal](15, 2) null,
    [ValorBaseCalculoICMSSTInventario] [decimal](15, 2) null,
    [ValorBaseCalculoFCPSTRetidoCompra] [decimal](15, 2) null,
    [PercentualAliquotaFCPSTRetidoCompra] [decimal](7, 4) null,
    [ValorFCPSTRetidoCompra] [decimal](15, 2) null,
    [CodEmpresas] [int] null,
    [CodNotasItensICMSSTRetidoCompra] [int] null,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosImagens]') is null create table [dbo].[TAB_ProdutosImagens] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [NomeArquivo] [nvarchar](max) null,
    [Padrao] [bit] null,
    [UtilizarSistema] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosImagensECommerce]') is null create table [dbo].[TAB_ProdutosImagensECommerce] (
    [Cod] [int] not null identity,
    [CodProdutosImagens] [int] not null default 0,
    [CodECommerce] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosKit]') is null create table [dbo].[TAB_ProdutosKit] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](19, 4) null,
    [CodProdutos] [int] not null default 0,
    [CodProdutosPai] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosKitPrecos]') is null create table [dbo].[TAB_ProdutosKitPrecos] (
    [Cod] [int] not null identity,
    [CodProdutosKit] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [Preco] [decimal](19, 4) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosLotesDetalhes]') is null create table [dbo].[TAB_ProdutosLotesDetalhes] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    [Lote] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    [Validade] [datetime] null,
    [Fabricacao] [datetime] null,
    [Safra] [nvarchar](max) null,
    [Certificado] [nvarchar](max) null,
    [DataCertificado] [datetime] null,
    [Termo] [nvarchar](max) null,
    [Amostragem] [nvarchar](max) null,
    [Renasem] [nvarchar](max) null,
    [CodProdutosPeneiras] [int] null,
    [PercentualSementesPuras] [decimal](6, 2) null,
    [PercentualGerminacao] [decimal](6, 2) null,
    [PercentualSementesDuras] [decimal](6, 2) null,
    [PesoMilSementes] [decimal](6, 2) null,
    [Vigor] [decimal](6, 2) null,
    [OutrasEspeciesCultivadas] [int] null,
    [SementesSilvestres] [int] null,
    [OutrasCultivares] [int] null,
    [SementesNocivasToleradas] [int] null,
    [ValidadeTesteGerminacao] [nvarchar](max) null,
    [BoletimAnalise] [nvarchar](max) null,
    [CodEmpresas] [int] null,
    [Atestado] [nvarchar](max) null,
    [Categoria] [nvarchar](max) null,
    [CodEmbalagens] [int] null,
    [CodClientesLaboratorio] [int] null,
    [CodUsuarios] [int] null,
    [SementesNocivasProibidas] [int] null,
    [Aveia] [int] null,
    [PercentualGerminacaoExtra] [decimal](6, 2) null,
    [PesoBruto] [money] null,
    [PesoLiquido] [money] null,
    [DataUltimaAlteracao] [datetime] null,
    [DataAnalise] [datetime] null,
    [PesoPorEmbalagem] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosMarcas]') is null create table [dbo].[TAB_ProdutosMarcas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosOrigemEmpresa]') is null create table [dbo].[TAB_ProdutosOrigemEmpresa] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    [CodEmpresas] [int] not null default 0,
    [Origem] [tinyint] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPeneiras]') is null create table [dbo].[TAB_ProdutosPeneiras] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Ativo] [tinyint] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecos]') is null create table [dbo].[TAB_ProdutosPrecos] (
    [Cod] [int] not null identity,
    [DataUltimaAlteracao] [datetime] null,
    [Preco] [money] null,
    [Custo] [money] null,
    [ValorFreteEmbutido] [decimal](8, 4) null,
    [PercentualDescontoMaximo] [decimal](8, 4) null,
    [CodEmpresas] [int] not null default 0,
    [CodUsuarios] [int] null,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosMovimentacoes]') is null create table [dbo].[TAB_ProdutosPrecosMovimentacoes] (
    [Cod] [int] not null identity,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [CodUsuarios] [int] null,
    [Preco] [money] null,
    [Data] [datetime] null,
    [Custo] [decimal](15, 4) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegras]') is null create table [dbo].[TAB_ProdutosPrecosRegras] (
    [Cod] [int] not null identity,
    [CodTiposEstoque] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] null,
    [CodProdutosPrecosTiposAtualizar] [int] not null default 0,
    [ValorBaseOrigem] [int] not null default 0,
    [PercentualICMS] [money] null,
    [PercentualComissao] [money] null,
    [PercentualDespesasAdministrativas] [money] null,
    [PercentualFrete] [money] null,
    [PercentualPisCofins] [money] null,
    [PercentualMargem] [money] null,
    [AtualizarPrecoComBaseComponentesProduto] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasCategorias]') is null create table [dbo].[TAB_ProdutosPrecosRegrasCategorias] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [CodCategorias] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasEmpresas]') is null create table [dbo].[TAB_ProdutosPrecosRegrasEmpresas] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasGrupoSimilaridade]') is null create table [dbo].[TAB_ProdutosPrecosRegrasGrupoSimilaridade] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [GrupoSimilaridade] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasProdutos]') is null create table [dbo].[TAB_ProdutosPrecosRegrasProdutos] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasProdutosGrupos]') is null create table [dbo].[TAB_ProdutosPrecosRegrasProdutosGrupos] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [CodProdutosGrupos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasProdutosMarcas]') is null create table [dbo].[TAB_ProdutosPrecosRegrasProdutosMarcas] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [CodProdutosMarcas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosRegrasProdutosPrecosTipos]') is null create table [dbo].[TAB_ProdutosPrecosRegrasProdutosPrecosTipos] (
    [Cod] [int] not null identity,
    [CodProdutosPrecoRegras] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosTipos]') is null create table [dbo].[TAB_ProdutosPrecosTipos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Inativo] [bit] null,
    [PercentualDescontoMaximo] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosPrecosTiposEmpresas]') is null create table [dbo].[TAB_ProdutosPrecosTiposEmpresas] (
    [Cod] [int] not null identity,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodEmpresas] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosSementesIntegracoesEstaduais]') is null create table [dbo].[TAB_ProdutosSementesIntegracoesEstaduais] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    [QuantidadeVolumeEmbalagem] [int] not null default 0,
    [TipoIntegracaoEstadual] [int] not null default 0,
    [CodIntegracaoEstadual] [int] not null default 0,
    [DescricaoIntegracaoEstadual] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosUnidades]') is null create table [dbo].[TAB_ProdutosUnidades] (
    [Cod] [int] not null identity,
    [Sigla] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosValorComercial]') is null create table [dbo].[TAB_ProdutosValorComercial] (
    [CodEmpresas] [int] not null,
    [CodProdutos] [int] not null,
    [ValorComercialAnterior] [decimal](20, 4) not null default 0,
    [ValorMedioComercialAnterior] [decimal](20, 4) not null default 0,
    [ValorComercial] [decimal](20, 4) not null default 0,
    [ValorMedioComercial] [decimal](20, 4) not null default 0,
    primary key ([CodEmpresas], [CodProdutos])
);
if object_id(N'[dbo].[TAB_ProdutosValorComercialMovimentacao]') is null create table [dbo].[TAB_ProdutosValorComercialMovimentacao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [QuantidadeNota] [decimal](18, 2) not null default 0,
    [ValorComercialAnterior] [decimal](20, 4) not null default 0,
    [ValorMedioComercialAnterior] [decimal](20, 4) not null default 0,
    [ValorComercial] [decimal](20, 4) not null default 0,
    [ValorMedioComercial] [decimal](20, 4) not null default 0,
    [Data] [datetime] not null,
    [CodUsuarios] [int] not null default 0,
    [CodNotas] [int] null,
    [NumeroNota] [bigint] null,
    [MotivoAcerto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosVeiculosDetalhes]') is null create table [dbo].[TAB_ProdutosVeiculosDetalhes] (
    [Cod] [int] not null identity,
    [CodProdutosEstoque] [int] null,
    [CodUsuarios] [int] null,
    [Chassi] [varchar](17) null,
    [CodigoCor] [int] null,
    [DescricaoCor] [varchar](40) null,
    [Potencia] [nvarchar](max) null,
    [Cilindradas] [int] null,
    [NumeroSerie] [varchar](9) null,
    [TipoCombustivel] [int] null,
    [NumeroMotor] [varchar](21) null,
    [CapacidadeMaximaTracao] [decimal](9, 4) null,
    [DistanciaEntreEixos] [int] null,
    [AnoModelo] [int] null,
    [AnoFabricacao] [int] null,
    [TipoPintura] [nvarchar](max) null,
    [TipoVeiculo] [int] null,
    [EspecieVeiculo] [int] null,
    [CondicaoVIN] [varchar](1) null,
    [CondicaoVeiculo] [int] null,
    [CodigoMarcaModelo] [varchar](6) null,
    [CodigoCorDenatran] [int] null,
    [CapacidadeMaximaLotacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosVendaCompraFutura]') is null create table [dbo].[TAB_ProdutosVendaCompraFutura] (
    [Cod] [int] not null identity,
    [CodNotas] [int] null,
    [CodNotasItens] [int] null,
    [CodProdutos] [int] null,
    [Tipo] [tinyint] null,
    [QuantidadeFutura] [money] null,
    [DevolucaoFutura] [money] null,
    [RemessaFutura] [money] null,
    [DevolucaoRemessaFutura] [money] null,
    [Situacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProdutosVendaCompraFuturaMovimentacao]') is null create table [dbo].[TAB_ProdutosVendaCompraFuturaMovimentacao] (
    [Cod] [int] not null identity,
    [CodProdutosVendaCompraFutura] [int] null,
    [CodNotas] [int] null,
    [CodNotasItens] [int] null,
    [CodProdutos] [int] null,
    [CodProdutosOrigem] [int] null,
    [DataEmissao] [datetime] null,
    [Tipo] [tinyint] null,
    [Quantidade] [money] null,
    [Situacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ProvedoresContatos]') is null create table [dbo].[TAB_ProvedoresContatos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Numero] [nvarchar](max) null,
    [OrigemContato] [tinyint] not null default 0,
    [CodFuncionarios] [int] null,
    [CodTelefones] [int] null,
    [CodClientes] [int] null,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Receita]') is null create table [dbo].[TAB_Receita] (
    [Cod] [int] not null identity,
    [Bico] [nvarchar](max) null,
    [Ativo] [bit] null,
    [ConversorDose] [decimal](19, 4) null,
    [ComplementoDosagem] [nvarchar](max) null,
    [Concentracao] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [Diagnostico] [nvarchar](max) null,
    [Dosagem] [decimal](19, 4) null,
    [Epoca] [nvarchar](max) null,
    [Fitoxidade] [nvarchar](max) null,
    [Formulacao] [nvarchar](max) null,
    [IntervaloSeguranca] [nvarchar](max) null,
    [CodCulturas] [int] null,
    [ModalidadeAplicacao] [nvarchar](max) null,
    [OBS1] [nvarchar](max) null,
    [OBS2] [nvarchar](max) null,
    [OBS3] [nvarchar](max) null,
    [Observacoes] [nvarchar](max) null,
    [Orientacao] [nvarchar](max) null,
    [CodProdutos] [int] null,
    [Toxidade] [nvarchar](max) null,
    [Vazao] [nvarchar](max) null,
    [CodProdutosDosagem] [int] null,
    [TAB_Culturas_Cod] [int] null,
    [TAB_Produtos_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ReceitaAgronomica]') is null create table [dbo].[TAB_ReceitaAgronomica] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodClientesInscricoes] [int] null,
    [CodArt] [int] null,
    [NumeroReceita] [nvarchar](max) null,
    [NumeroArt] [nvarchar](max) null,
    [DataEmissao] [datetime] null,
    [LatitudeLocaisAplicacao] [nvarchar](max) null,
    [LongitudeLocaisAplicacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ReceitaAgronomicaArquivos]') is null create table [dbo].[TAB_ReceitaAgronomicaArquivos] (
    [Cod] [int] not null identity,
    [CodReceitaAgronomica] [int] not null default 0,
    [Arquivo] [varbinary](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ReceitaAgronomicaRecomendacoes]') is null create table [dbo].[TAB_ReceitaAgronomicaRecomendacoes] (
    [Cod] [int] not null identity,
    [CodReceitaAgronomica] [int] not null default 0,
    [CodProdutos] [int] null,
    [CodCulturas] [int] null,
    [AreaTratar] [money] not null default 0,
    [Quantidade] [money] not null default 0,
    [UnidadeAreaTratar] [nvarchar](max) null,
    [Diagnostico] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ReceitaDiagnosticos]') is null create table [dbo].[TAB_ReceitaDiagnosticos] (
    [Cod] [int] not null identity,
    [Dosagem] [decimal](19, 4) null,
    [CodigoIntegracaoSiga] [int] null,
    [CodigoIntegracaoSigaAreaTratar] [int] null,
    [CodigoIntegracaoSigaDosagem] [int] null,
    [CodReceita] [int] null,
    [DescricaoIntegracaoSigaAreaTratar] [nvarchar](max) null,
    [DescricaoIntegracaoSigaDosagem] [nvarchar](max) null,
    [Diagnostico] [nvarchar](max) null,
    [UnidadeDosagem] [nvarchar](max) null,
    [CodUsuarios] [int] null,
    [TAB_Receita_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPreco]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPreco] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [TipoPessoa] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal] (
    [Cod] [int] not null identity,
    [CodRegrasAtribuicaoTabelasPreco] [int] not null default 0,
    [CodClientesAtividadeFiscal] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente] (
    [Cod] [int] not null identity,
    [CodRegrasAtribuicaoTabelasPreco] [int] not null default 0,
    [CodClientesCategoria] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPrecoClientes]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPrecoClientes] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [CodRegrasAtribuicaoTabelasPreco] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos] (
    [Cod] [int] not null identity,
    [CodProdutosPrecosTipos] [int] not null default 0,
    [CodRegrasAtribuicaoTabelasPreco] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPrecoSituacao]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPrecoSituacao] (
    [Cod] [int] not null identity,
    [CodRegrasAtribuicaoTabelasPreco] [int] not null default 0,
    [CodClientesSituacao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasAtribuicaoTabelasPrecoUF]') is null create table [dbo].[TAB_RegrasAtribuicaoTabelasPrecoUF] (
    [Cod] [int] not null identity,
    [CodRegrasAtribuicaoTabelasPreco] [int] not null default 0,
    [Estado] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasComissoes]') is null create table [dbo].[TAB_RegrasComissoes] (
    [Cod] [int] not null identity,
    [ValorInicial] [decimal](19, 4) null,
    [ValorFinal] [decimal](19, 4) null,
    [PercentualComissao] [decimal](19, 4) null,
    [CodNaturezaOperacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentos]') is null create table [dbo].[TAB_RegrasEnvioDocumentos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] null,
    [EnviarEmail] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentosArquivos]') is null create table [dbo].[TAB_RegrasEnvioDocumentosArquivos] (
    [Cod] [int] not null identity,
    [CodRegrasEnvioDocumentos] [int] null,
    [DescricaoArquivo] [nvarchar](max) null,
    [ArquivoBytes] [varbinary](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentosClientes]') is null create table [dbo].[TAB_RegrasEnvioDocumentosClientes] (
    [Cod] [int] not null identity,
    [CodClientes] [int] null,
    [CodRegrasEnvioDocumentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentosEmpresas]') is null create table [dbo].[TAB_RegrasEnvioDocumentosEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodRegrasEnvioDocumentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentosNaturezas]') is null create table [dbo].[TAB_RegrasEnvioDocumentosNaturezas] (
    [Cod] [int] not null identity,
    [CodNaturezaOperacao] [int] null,
    [CodRegrasEnvioDocumentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentosProdutos]') is null create table [dbo].[TAB_RegrasEnvioDocumentosProdutos] (
    [Cod] [int] not null identity,
    [CodRegrasEnvioDocumentos] [int] null,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasEnvioDocumentosProdutosGrupos]') is null create table [dbo].[TAB_RegrasEnvioDocumentosProdutosGrupos] (
    [Cod] [int] not null identity,
    [CodProdutosGrupos] [int] null,
    [CodRegrasEnvioDocumentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMS]') is null create table [dbo].[TAB_RegrasICMS] (
    [Cod] [int] not null,
    [Ativo] [bit] null,
    [DesconsiderarIcmsDesoneradoTotalNF] [bit] null,
    [CalcularValorFCPBaseCheia] [bit] null,
    [CodigoMotivoDesoneracaoICMS] [tinyint] null,
    [ContribuinteICMS] [tinyint] null,
    [IncluirIPIBaseICMS] [tinyint] null,
    [NaoIncluirValorFreteBaseICMS] [bit] null,
    [NaoIncluirValorFreteBaseIPI] [bit] null,
    [InscricaoEstadual] [tinyint] null,
    [NaoCalcularIPI] [tinyint] null,
    [NaoCalcularDIFAL] [bit] null,
    [NaoConsiderarMVaST] [tinyint] null,
    [NaoAplicarCalculoSTNormativa39] [bit] null,
    [NaoDiminuirICMSProprioCalculoICMSSTBaseDupla] [bit] null,
    [NaoSubtrairICMSProprioDaST] [tinyint] null,
    [SubtrairICMdaSTreduzindoBaseST] [tinyint] null,
    [AliquotaFCPICMS] [decimal](6, 4) null,
    [CodClientesAtividadeFiscal] [int] null,
    [CodMensagensDocumentos] [int] null,
    [CodProdutos] [int] null,
    [CodRegime] [int] null,
    [Origem] [int] null,
    [TipoPessoa] [int] null,
    [Aliquota] [money] null,
    [AliquotaICMDiferido] [money] null,
    [AliquotaST] [money] null,
    [AliquotaBeneficioFiscal] [money] null,
    [Base] [money] null,
    [BaseST] [money] null,
    [MVA] [money] null,
    [PercentualCargaTributariaMedia] [money] null,
    [CFOP] [nvarchar](max) null,
    [NCMDefinido] [nvarchar](max) null,
    [CFOPDestino] [nvarchar](max) null,
    [CodigoBeneficioFiscal] [nvarchar](max) null,
    [CodigoAjustePRODEPE] [nvarchar](max) null,
    [CSOSN] [nvarchar](max) null,
    [CST] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [Mensagem] [nvarchar](max) null,
    [NCM] [nvarchar](max) null,
    [NomeArquivo] [nvarchar](max) null,
    [Regiao] [nvarchar](max) null,
    [CodigoDestinoOperacao] [tinyint] null,
    [PrecoAbaixoPauta] [bit] not null default 0,
    [TipoCalculoDIFAL] [int] not null default 0,
    [TipoBaseCalculoDifal] [tinyint] not null default 0,
    [FormatoCalculoBaseICMSIPI] [int] null,
    [BaseCalculoDIFAL] [decimal](18, 2) null,
    [CSTIPI] [nvarchar](max) null,
    [CodigoEnquadramentoIPI] [int] null,
    [CodICMMensagem] [int] null,
    [CalcularFundoReformaRS] [bit] null,
    [PercentualFundoReformaRS] [decimal](18, 2) null,
    [UtilizarCustoBaseCalculoICMS] [bit] null,
    [TipoCustoBaseCalculoICMS] [int] null,
    [UtilizarCustoBaseCalculoIPI] [bit] null,
    [TipoCustoBaseCalculoIPI] [int] null,
    [CalculoIcmsDesonerado] [int] null,
    [CodigoCreditoPresumido] [nvarchar](max) null,
    [PercentualCreditoPresumido] [decimal](18, 2) null,
    [CodigoBeneficioFiscalReducaoBaseCalculo] [nvarchar](max) null,
    [BuscaAliquotaInterestadualUF] [bit] null,
    [CalcularProtege] [bit] null,
    [EnviarGrupoCombustiveisNFe] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMSClientes]') is null create table [dbo].[TAB_RegrasICMSClientes] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [CodRegrasICMS] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMSCodigoAjusteFiscal]') is null create table [dbo].[TAB_RegrasICMSCodigoAjusteFiscal] (
    [Cod] [int] not null identity,
    [CodRegrasICMS] [int] not null default 0,
    [CodigoAjusteFiscal] [nvarchar](max) null,
    [AliquotaCreditoAjuste] [decimal](18, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMSEmpresas]') is null create table [dbo].[TAB_RegrasICMSEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodRegrasICMS] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMSNaturezaOperacao]') is null create table [dbo].[TAB_RegrasICMSNaturezaOperacao] (
    [Cod] [int] not null identity,
    [CodNaturezaOperacao] [int] not null default 0,
    [CodRegrasICMS] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMSNCM]') is null create table [dbo].[TAB_RegrasICMSNCM] (
    [Cod] [int] not null identity,
    [NCM] [nvarchar](max) null,
    [CEST] [nvarchar](max) null,
    [CodRegrasICMS] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasICMSProdutosCategoriaFiscal]') is null create table [dbo].[TAB_RegrasICMSProdutosCategoriaFiscal] (
    [Cod] [int] not null identity,
    [CodRegrasICMS] [int] not null default 0,
    [CodProdutosCategoriaFiscal] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPisCofins]') is null create table [dbo].[TAB_RegrasPisCofins] (
    [Cod] [int] not null,
    [Ativo] [bit] not null default 0,
    [Cofins] [bit] null,
    [DiminuirValorICMBasePisCofins] [bit] null,
    [DiminuirValorSTBasePisCofins] [bit] null,
    [Pis] [bit] null,
    [UtilizarLucroBaseCalculoPisCofins] [bit] null,
    [CodClientes] [int] null,
    [CodClientesAtividadeFiscal] [int] null,
    [CodProdutos] [int] null,
    [CodRegime] [int] null,
    [TipoPessoa] [int] null,
    [AliquotaCofins] [money] null,
    [AliquotaPis] [money] null,
    [PercentualReducaoBaseCalculoPisCofins] [money] null,
    [BaseCalculoCreditoPisCofins] [nvarchar](max) null,
    [CFOP] [nvarchar](max) null,
    [CodigoContribuicaoSocial] [nvarchar](max) null,
    [CodTipoCreditoPisCofins] [nvarchar](max) null,
    [CSTCofins] [nvarchar](max) null,
    [CSTPis] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [NaturezaReceitaPisCofins] [nvarchar](max) null,
    [NCM] [nvarchar](max) null,
    [Mensagem] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPisCofinsEmpresas]') is null create table [dbo].[TAB_RegrasPisCofinsEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodRegrasPisCofins] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPisCofinsNaturezaOperacao]') is null create table [dbo].[TAB_RegrasPisCofinsNaturezaOperacao] (
    [Cod] [int] not null identity,
    [CodNaturezaOperacao] [int] not null default 0,
    [CodRegrasPisCofins] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPisCofinsNCM]') is null create table [dbo].[TAB_RegrasPisCofinsNCM] (
    [Cod] [int] not null identity,
    [NCM] [nvarchar](max) null,
    [CodRegrasPisCofins] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPisCofinsProdutosCategoriaFiscal]') is null create table [dbo].[TAB_RegrasPisCofinsProdutosCategoriaFiscal] (
    [Cod] [int] not null identity,
    [CodProdutosCategoriaFiscal] [int] not null default 0,
    [CodRegrasPisCofins] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPisCofinsRetencao]') is null create table [dbo].[TAB_RegrasPisCofinsRetencao] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [CodNaturezaOperacao] [int] null,
    [NCM] [nvarchar](max) null,
    [AliquotaRetencaoPis] [money] null,
    [AliquotaRetencaoCofins] [money] null,
    [MensagemNF] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPromocoes]') is null create table [dbo].[TAB_RegrasPromocoes] (
    [Cod] [int] not null identity,
    [Ativo] [bit] null,
    [CodProdutos] [int] null,
    [CodProdutosGrupos] [int] null,
    [DataInicial] [datetime] null,
    [DataFinal] [datetime] null,
    [DataUltimaAlteracao] [datetime] null,
    [PercentualDescontoUnitario] [decimal](9, 6) null,
    [QuantidadeMinima] [decimal](19, 4) null,
    [QuantidadeItensPromocionais] [int] null,
    [ValorDescontoUnitario] [decimal](19, 4) null,
    [PrazoMaximo] [int] null,
    [ConsiderarRegraPorProduto] [bit] null,
    [CodProdutosMarcas] [int] null,
    [CodProdutosPrecosTipos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RegrasPromocoesEmpresas]') is null create table [dbo].[TAB_RegrasPromocoesEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] null,
    [CodRegrasPromocoes] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Reinf]') is null create table [dbo].[TAB_Reinf] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodEmpresasContribuinte] [int] not null default 0,
    [Evento] [nvarchar](max) null,
    [IDEvento] [nvarchar](max) null,
    [IDLote] [nvarchar](max) null,
    [IDArquivo] [nvarchar](max) null,
    [PeriodoApuracao] [nvarchar](max) null,
    [CodUsuarios] [int] not null default 0,
    [Situacao] [nvarchar](max) null,
    [XMLEnvio] [nvarchar](max) null,
    [XMLRetorno] [nvarchar](max) null,
    [Hash] [nvarchar](max) null,
    [NumeroRecibo] [nvarchar](max) null,
    [DataHoraProcesso] [datetime] null,
    [CodRetorno] [int] null,
    [NumeroProtocoloEntrada] [nvarchar](max) null,
    [ProtocoloEnvioLote] [nvarchar](max) null,
    [CNPJPrestador] [nvarchar](max) null,
    [InscricaoTomador] [nvarchar](max) null,
    [InscricaoEstabelecimento] [nvarchar](max) null,
    [InscricaoProdutor] [nvarchar](max) null,
    [CNPJBeneficiarioPessoaJuridica] [nvarchar](max) null,
    [CPFBeneficiarioPessoaFisica] [nvarchar](max) null,
    [IndicativoAberturaFechamentoR4000] [tinyint] not null default 0,
    [EventoExcluido] [nvarchar](max) null,
    [IDEventoExcluido] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RelatorioClassificacaoClienteConfiguracoes]') is null create table [dbo].[TAB_RelatorioClassificacaoClienteConfiguracoes] (
    [Cod] [int] not null identity,
    [IntervaloInferior] [decimal](18, 2) null,
    [IntervaloSuperior] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RequisicoesCompras]') is null create table [dbo].[TAB_RequisicoesCompras] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodFuncionarios] [int] not null default 0,
    [CodCentrosCusto] [int] not null default 0,
    [CodSubCentrosCusto] [int] null,
    [Justificativa] [nvarchar](max) null,
    [MotivoCancelamento] [nvarchar](max) null,
    [Prioridade] [int] not null default 0,
    [Status] [int] not null default 0,
    [Situacao] [int] not null default 0,
    [DataRequisicao] [datetime] not null,
    [DataDesejada] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RequisicoesComprasArquivos]') is null create table [dbo].[TAB_RequisicoesComprasArquivos] (
    [Cod] [int] not null identity,
    [CodRequisicoesCompras] [int] null,
    [CodUsuarios] [int] null,
    [Descricao] [nvarchar](max) null,
    [ArquivoBytes] [varbinary](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RequisicoesComprasProdutos]') is null create table [dbo].[TAB_RequisicoesComprasProdutos] (
    [Cod] [int] not null identity,
    [CodRequisicoesCompras] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutos] [int] not null default 0,
    [Observacao] [nvarchar](max) null,
    [Quantidade] [decimal](18, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Romaneios]') is null create table [dbo].[TAB_Romaneios] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodClientesInscricoes] [int] null,
    [CodClientesClassificador] [int] null,
    [CodClientesContraPartida] [int] null,
    [CodContratosGraosCPRContraPartida] [int] null,
    [CodNaturezaOperacao] [int] null,
    [Numero] [int] not null default 0,
    [CodNotas] [int] null,
    [Tipo] [nvarchar](max) null,
    [Safra] [int] not null default 0,
    [DataCriacao] [datetime] null,
    [DataEmissao] [datetime] not null,
    [DataHoraFechamento] [datetime] null,
    [Placa] [nvarchar](max) null,
    [Placa2] [nvarchar](max) null,
    [Placa3] [nvarchar](max) null,
    [Placa4] [nvarchar](max) null,
    [NFP] [nvarchar](max) null,
    [PercentualUmidade] [decimal](18, 2) null,
    [PesoUmidade] [int] null,
    [PercentualImpureza] [decimal](18, 2) null,
    [PesoImpureza] [int] null,
    [PesoVazio] [int] null,
    [PesoCheio] [int] null,
    [PesoBruto] [int] null,
    [PesoLiquido] [int] null,
    [Umidade] [money] null,
    [Status] [tinyint] null,
    [CodCulturasTiposUmidade] [int] null,
    [CodCulturasTiposGrao] [int] null,
    [RecebimentoExpedicao] [nvarchar](max) null,
    [ValorFreteTonelada] [decimal](15, 2) null,
    [TipoVeiculo] [int] null,
    [RegistrarBaixaCreditosRoyaltiesRalsarex] [bit] null,
    [MensagemBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [IDBaixaCreditosRoyaltiesRalsarex] [nvarchar](max) null,
    [QuantidadeBaixaCreditosRoyaltiesRalsarex] [int] null,
    [StatusBaixaCreditosRoyaltiesRalsarex] [tinyint] null,
    [DataBaixaCreditosRoyaltiesRalsarex] [datetime] null,
    [PesoImpurezaGramas] [decimal](15, 2) null,
    [CodDescontoImpurezaImpurezas] [int] null,
    [PesoArdidoGramas] [decimal](15, 2) null,
    [CodDescontoImpurezaArdido] [int] null,
    [TaxaArmazenagemDevolucaoVariavel] [decimal](18, 2) null,
    [PesoArmazenagemDevolucaoVariavel] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RomaneiosImagens]') is null create table [dbo].[TAB_RomaneiosImagens] (
    [Cod] [int] not null identity,
    [CodGraosBalancaCameras] [int] null,
    [TipoImagemRomaneio] [int] not null default 0,
    [NomeArquivo] [nvarchar](max) null,
    [Data] [datetime] not null,
    [DataTemporaria] [datetime] null,
    [ImagemBytes] [varbinary](max) null,
    [CodRomaneio] [int] null,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Rotas]') is null create table [dbo].[TAB_Rotas] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticas]') is null create table [dbo].[TAB_RotinasAutomaticas] (
    [Cod] [int] not null identity,
    [UrlComunicacao] [nvarchar](max) null,
    [CodTokenAPI] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasAlertaFinanceiro]') is null create table [dbo].[TAB_RotinasAutomaticasAlertaFinanceiro] (
    [Cod] [int] not null identity,
    [AssuntoEmail] [nvarchar](max) null,
    [CodUsuariosMensagemFalha] [int] null,
    [CodTemplatesMensagens] [int] null,
    [Descricao] [nvarchar](max) null,
    [EnviarBoletos] [bit] not null default 0,
    [EnviarOrdemEntrega] [bit] not null default 0,
    [EnviarNotaFiscal] [bit] null,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [EmailFalha] [nvarchar](max) null,
    [GravarHistoricoCobrancaTitulo] [bit] null,
    [HorarioEnvio] [nvarchar](max) null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [NumeroDias] [int] not null default 0,
    [TipoAnaliseData] [int] not null default 0,
    [TipoAnalise] [int] not null default 0,
    [TextoEnvio] [nvarchar](max) null,
    [TipoFiltroBoleto] [int] not null default 0,
    [FormaEnvio] [int] not null default 0,
    [CodConfiguradorProvedores] [int] null,
    [TelefoneMensagemFalha] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasAlertaFinanceiroDePara]') is null create table [dbo].[TAB_RotinasAutomaticasAlertaFinanceiroDePara] (
    [Cod] [int] not null identity,
    [ValorTag] [nvarchar](max) null,
    [NomeComponente] [nvarchar](max) null,
    [CodRotinasAutomaticasAlertaFinanceiro] [int] not null default 0,
    [CodTemplatesMensagensComponentes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasAlertaFinanceiroEmpresas]') is null create table [dbo].[TAB_RotinasAutomaticasAlertaFinanceiroEmpresas] (
    [Cod] [int] not null identity,
    [CodRotinasAutomaticasAlertaFinanceiro] [int] not null default 0,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao]') is null create table [dbo].[TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao] (
    [Cod] [int] not null identity,
    [CodFinanceiroTitulosSituacao] [int] not null default 0,
    [CodRotinasAutomaticasAlertaFinanceiro] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasBotrix]') is null create table [dbo].[TAB_RotinasAutomaticasBotrix] (
    [Cod] [int] not null identity,
    [Token] [nvarchar](max) null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [EmailFalha] [nvarchar](max) null,
    [CodUsuariosMensagemFalha] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasBotrixConjuntoDados]') is null create table [dbo].[TAB_RotinasAutomaticasBotrixConjuntoDados] (
    [Cod] [int] not null identity,
    [CodRotinasAutomaticasBotrix] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [ChaveConjuntoDados] [nvarchar](max) null,
    [SQLConsulta] [nvarchar](max) null,
    [DataIntegracao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao]') is null create table [dbo].[TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao] (
    [Cod] [int] not null identity,
    [CodRotinasAutomaticasBotrixConjuntoDados] [int] not null default 0,
    [ExpressaoCrontab] [nvarchar](max) null,
    [ExpressaoExcluir] [nvarchar](max) null,
    [FiltroSQLConsulta] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasCancelamentoDocumentos]') is null create table [dbo].[TAB_RotinasAutomaticasCancelamentoDocumentos] (
    [Cod] [int] not null identity,
    [TipoDocumento] [int] not null default 0,
    [HorarioExecucao] [nvarchar](max) null,
    [TempoPermanenciaStatus] [int] not null default 0,
    [CodMotivoCancelamento] [int] null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [EmailFalha] [nvarchar](max) null,
    [CodUsuariosMensagemFalha] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas]') is null create table [dbo].[TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodRotinasAutomaticasCancelamentoDocumentos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus]') is null create table [dbo].[TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus] (
    [Cod] [int] not null identity,
    [CodPreVendaStatus] [int] not null default 0,
    [CodRotinasAutomaticasCancelamentoDocumentos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasConciliadoraCartoes]') is null create table [dbo].[TAB_RotinasAutomaticasConciliadoraCartoes] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [ExpressaoCrontab] [nvarchar](max) null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [EmailFalha] [nvarchar](max) null,
    [CodUsuariosMensagemFalha] [int] null,
    [ConciliadoraCartao] [int] not null default 0,
    [ChaveAcesso] [nvarchar](max) null,
    [ChaveSecreta] [nvarchar](max) null,
    [CodigoIndentificador] [nvarchar](max) null,
    [CodEmpresas] [nvarchar](max) null,
    [CodBandeirasCartao] [nvarchar](max) null,
    [DataBase] [datetime] null,
    [DataUltimaExecucao] [datetime] null,
    [BaixarTitulosAutomaticamente] [bit] null,
    [Origem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioEmail]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioEmail] (
    [Cod] [int] not null identity,
    [JsonEmail] [nvarchar](max) null,
    [Tipo] [int] not null default 0,
    [CodigoControle] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioMensagens]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioMensagens] (
    [Cod] [int] not null identity,
    [CodConfiguradorProvedores] [int] null,
    [CodTemplatesMensagens] [int] null,
    [CodUsuariosMensagemFalha] [int] null,
    [AssuntoEmail] [nvarchar](max) null,
    [Arquivo] [varbinary](max) null,
    [DescricaoArquivo] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [Dias] [int] not null default 0,
    [DiaEnvio] [int] not null default 0,
    [DiasAnalise] [int] not null default 0,
    [ExpressaoCrontab] [nvarchar](max) null,
    [EmailFalha] [nvarchar](max) null,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [FormaEnvio] [int] not null default 0,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [TextoEnvio] [nvarchar](max) null,
    [TelefoneMensagemFalha] [nvarchar](max) null,
    [TipoRotina] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioMensagensDePara]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioMensagensDePara] (
    [Cod] [int] not null identity,
    [ValorTag] [nvarchar](max) null,
    [NomeComponente] [nvarchar](max) null,
    [CodRotinasAutomaticasEnvioMensagens] [int] not null default 0,
    [CodTemplatesMensagensComponentes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes] (
    [Cod] [int] not null identity,
    [CodNaturezasOperacoes] [int] not null default 0,
    [CodRotinasAutomaticasEnvioMensagens] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioRelatorios]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioRelatorios] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [ExpressaoCrontab] [nvarchar](max) null,
    [Destinatarios] [nvarchar](max) null,
    [TituloEmail] [nvarchar](max) null,
    [TextoEmail] [nvarchar](max) null,
    [CodGeradorArquivos] [int] not null default 0,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [CodUsuariosMensagemFalha] [int] null,
    [EmailFalha] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros] (
    [Cod] [int] not null identity,
    [CodRotinasAutomaticasEnvioRelatorios] [int] not null default 0,
    [CodFiltrosParametrosPersonalizados] [int] not null default 0,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasEnvioXmlAcode]') is null create table [dbo].[TAB_RotinasAutomaticasEnvioXmlAcode] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [ExpressaoCrontab] [nvarchar](max) null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [EmailFalha] [nvarchar](max) null,
    [CodUsuariosMensagemFalha] [int] null,
    [Login] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [ApiKey] [nvarchar](max) null,
    [ExpiracaoApiKey] [datetime] null,
    [CodEmpresas] [nvarchar](max) null,
    [CodClientes] [nvarchar](max) null,
    [CodNaturezaOperacao] [nvarchar](max) null,
    [DataBaseEnvio] [datetime] null,
    [DataUltimaExecucao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasFusion]') is null create table [dbo].[TAB_RotinasAutomaticasFusion] (
    [Cod] [int] not null identity,
    [Login] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [ExpressaoCrontab] [nvarchar](max) null,
    [CodEmpresas] [int] not null default 0,
    [CodExpedicaoStatus] [int] not null default 0,
    [TipoAmbiente] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasGiver]') is null create table [dbo].[TAB_RotinasAutomaticasGiver] (
    [Cod] [int] not null identity,
    [AccessToken] [nvarchar](max) null,
    [CPFToken] [nvarchar](max) null,
    [OAuthToken] [nvarchar](max) null,
    [HorarioEnvio] [nvarchar](max) null,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasGiverNaturezasOperacoes]') is null create table [dbo].[TAB_RotinasAutomaticasGiverNaturezasOperacoes] (
    [Cod] [int] not null identity,
    [CodNaturezasOperacoes] [int] not null default 0,
    [CodRotinasAutomaticasGiver] [int] null,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasIntegracaoRemessasRetornos]') is null create table [dbo].[TAB_RotinasAutomaticasIntegracaoRemessasRetornos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [TipoIntegracao] [int] not null default 0,
    [FinalidadeIntegracao] [int] not null default 0,
    [FazerBaixaLiquidacaoTitulos] [bit] not null default 0,
    [ExpressaoCrontab] [nvarchar](max) null,
    [DataBase] [datetime] null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [CodUsuariosMensagemFalha] [int] null,
    [EmailFalha] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos]') is null create table [dbo].[TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos] (
    [Cod] [int] not null identity,
    [CodBancos] [int] not null default 0,
    [CodRotinasAutomaticasIntegracaoRemessasRetornos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas]') is null create table [dbo].[TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodRotinasAutomaticasIntegracaoRemessasRetornos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasLancamentoCte]') is null create table [dbo].[TAB_RotinasAutomaticasLancamentoCte] (
    [Cod] [int] not null identity,
    [CodFuncionario] [int] not null default 0,
    [DiasVencimento] [int] not null default 0,
    [ExpressaoCrontab] [nvarchar](max) null,
    [FormaRateioCTE] [int] not null default 0,
    [CodPlanoContas] [int] not null default 0,
    [CodNaturezaOperacao] [int] not null default 0,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasLog]') is null create table [dbo].[TAB_RotinasAutomaticasLog] (
    [Cod] [int] not null identity,
    [Rotina] [int] not null default 0,
    [Data] [datetime] not null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_RotinasAutomaticasRotinasSQL]') is null create table [dbo].[TAB_RotinasAutomaticasRotinasSQL] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [ExpressaoCrontab] [nvarchar](max) null,
    [SQLExecutar] [nvarchar](max) null,
    [NaoEnviarAvisoFalha] [bit] not null default 0,
    [EnviarEmailFalha] [bit] not null default 0,
    [EnviarMensagemFalha] [bit] not null default 0,
    [EmailFalha] [nvarchar](max) null,
    [CodUsuariosMensagemFalha] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SementesTermoAditivo]') is null create table [dbo].[TAB_SementesTermoAditivo] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [Arquivo] [varbinary](max) null,
    [TipoAditivo] [int] not null default 0,
    [IdentificacaoEmpresa] [int] not null default 0,
    [InformacoesTratamento] [nvarchar](max) null,
    [TipoTermoAditivo] [int] not null default 0,
    [NumeroTermo] [int] null,
    [AnoTermo] [int] null,
    [DataTermo] [datetime] null,
    [Certificado] [nvarchar](max) null,
    [DataCertificado] [datetime] null,
    [SafraSementesImpressao] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [CodTecnicoResponsavel] [int] not null default 0,
    [AnoAditivo] [int] not null default 0,
    [NumeroAditivo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SementesTermoAditivoLotes]') is null create table [dbo].[TAB_SementesTermoAditivoLotes] (
    [Cod] [int] not null identity,
    [CodLote] [int] not null default 0,
    [NumeroEmbalagensOriginal] [int] null,
    [NumeroEmbalagensNovo] [int] null,
    [DataTratamento] [datetime] null,
    [PesoEmbalagemOriginal] [decimal](20, 2) null,
    [PesoEmbalagemNovo] [decimal](20, 2) null,
    [CodTermoAditivo] [int] not null default 0,
    [CodSementesTratamentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SementesTermosConformidade]') is null create table [dbo].[TAB_SementesTermosConformidade] (
    [Cod] [int] not null identity,
    [Numero] [int] not null default 0,
    [AnoTermo] [int] null,
    [CodClientesLaboratorio] [int] not null default 0,
    [SafraLote] [nvarchar](max) null,
    [SafraInformativaTermo] [nvarchar](max) null,
    [DataCriacao] [datetime] not null,
    [Arquivo] [varbinary](max) null,
    [AssinadoDigitalmente] [bit] null,
    [CodEmpresas] [int] not null default 0,
    [CodClientesTecnicoResponsavel] [int] not null default 0,
    [CodUsuariosCriacao] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SementesTermosConformidadeLotes]') is null create table [dbo].[TAB_SementesTermosConformidadeLotes] (
    [Cod] [int] not null identity,
    [Lote] [nvarchar](max) null,
    [CodSementesTermosConformidade] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SementesTratamentos]') is null create table [dbo].[TAB_SementesTratamentos] (
    [Cod] [int] not null identity,
    [Observacao] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SenhasLiberacao]') is null create table [dbo].[TAB_SenhasLiberacao] (
    [Cod] [int] not null identity,
    [CodUsuariosCriacao] [int] not null default 0,
    [CodUsuariosUtilizacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Setores]') is null create table [dbo].[TAB_Setores] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SincVendas]') is null create table [dbo].[TAB_SincVendas] (
    [Cod] [int] not null identity,
    [IDVenda] [nvarchar](50) null,
    [CodEmpresas] [int] null,
    [CodClientes] [int] null,
    [DescricaoCliente] [nvarchar](60) null,
    [CNPJCPFCliente] [nvarchar](18) null,
    [DataEmissao] [datetime] null,
    [HoraEmissao] [nvarchar](8) null,
    [DataSaida] [datetime] null,
    [HoraSaida] [nvarchar](8) null,
    [NumeroNota] [nvarchar](20) null,
    [Serie] [nvarchar](3) null,
    [Modelo] [nvarchar](5) null,
    [Especie] [nvarchar](5) null,
    [CodNaturezaOperacao] [int] null,
    [CodFuncionarios] [int] null,
    [CodFuncionariosSuplente] [int] null,
    [CodTransportadores] [int] null,
    [DescricaoTransportador] [nvarchar](60) null,
    [CodBancos] [int] null,
    [CodPlanoContas] [int] null,
    [CodCentrosCusto] [int] null,
    [ValorTotalProduto] [money] null,
    [ValorTotalServico] [money] null,
    [ValorTotalNota] [money] null,
    [ValorFrete] [money] null,
    [ValorDesconto] [money] null,
    [PercentualDesconto] [decimal](9, 2) null,
    [ValorAcrescimo] [money] null,
    [PercentualAcrescimo] [decimal](9, 2) null,
    [ValorDespesas] [money] null,
    [ValorIRRF] [money] null,
    [ValorBaseICM] [money] null,
    [ValorICM] [money] null,
    [ValorICMIsento] [money] null,
    [ValorICMOutras] [money] null,
    [ValorISSQN] [money] null,
    [PercentualComissaoNota] [decimal](9, 2) null,
    [MensagemNota] [nvarchar](max) null,
    [CodTerminal] [int] null,
    [CodPreVenda] [int] null,
    [UsuarioLiberacao] [nvarchar](20) null,
    [SenhaLiberacao] [nvarchar](20) null,
    [Origem] [nvarchar](10) null,
    [DataHoraVenda] [nvarchar](20) null,
    [DataHoraFaturamento] [nvarchar](20) null,
    [DataHoraEntrega] [nvarchar](20) null,
    [NFeID] [nvarchar](50) null,
    [NFeProtocoloEnvio] [nvarchar](20) null,
    [NFeProtocoloCancelamento] [nvarchar](20) null,
    [NFeLote] [nvarchar](20) null,
    [NFeContingencia] [int] null,
    [NFeTipoAmbiente] [int] null,
    [NFeDataRecebimento] [nvarchar](20) null,
    [NFeXMLDistribuicao] [nvarchar](max) null,
    [AlvoLin] [nvarchar](5) null,
    [Cancelamento] [bit] null,
    [EmailAlertaEnviado] [bit] null,
    [EmailEnviado] [int] null,
    [CodUsuariosCriacao] [int] null,
    [Atualizado] [bit] null,
    [Status] [nvarchar](200) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SincVendasFormasPagamento]') is null create table [dbo].[TAB_SincVendasFormasPagamento] (
    [Cod] [int] not null identity,
    [IDVenda] [nvarchar](50) null,
    [CodFormasPagamento] [int] null,
    [CodBancos] [int] null,
    [Data] [datetime] null,
    [Valor] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SincVendasItens]') is null create table [dbo].[TAB_SincVendasItens] (
    [Cod] [int] not null identity,
    [IDVenda] [nvarchar](50) null,
    [CodProdutos] [int] null,
    [CodProdutosGradeTipo] [int] null,
    [Quantidade] [decimal](18, 4) null,
    [Unitario] [decimal](18, 4) null,
    [Total] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SincVendasItensLote]') is null create table [dbo].[TAB_SincVendasItensLote] (
    [Cod] [int] not null identity,
    [IDVenda] [nvarchar](50) null,
    [CodProdutos] [int] null,
    [Lote] [nvarchar](20) null,
    [Quantidade] [decimal](18, 4) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPConfiguracoes]') is null create table [dbo].[TAB_SIGEPConfiguracoes] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPContratos]') is null create table [dbo].[TAB_SIGEPContratos] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPContratosCartaoPostagem]') is null create table [dbo].[TAB_SIGEPContratosCartaoPostagem] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodSIGEPContratos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPContratosCartaoPostagemServicos]') is null create table [dbo].[TAB_SIGEPContratosCartaoPostagemServicos] (
    [Cod] [int] not null identity,
    [CodSIGEPContratosCartaoPostagem] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPContratosCartaoPostagemServicosAdicionais]') is null create table [dbo].[TAB_SIGEPContratosCartaoPostagemServicosAdicionais] (
    [Cod] [int] not null identity,
    [CodServicos] [nvarchar](max) null,
    [IDServicosAdicionais] [nvarchar](max) null,
    [SiglaServicosAdicionais] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPObjetos]') is null create table [dbo].[TAB_SIGEPObjetos] (
    [Cod] [int] not null identity,
    [ValorDeclarado] [decimal](9, 2) null,
    [ValorACobrar] [decimal](9, 2) null,
    [CodNotas] [int] not null default 0,
    [CodSIGEPContratos] [int] not null default 0,
    [CodSIGEPContratosCartaoPostagem] [int] not null default 0,
    [CodSIGEPContratosCartaoPostagemServicos] [int] not null default 0,
    [CodSIGEPPreListagemPostagem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SIGEPPreListagemPostagem]') is null create table [dbo].[TAB_SIGEPPreListagemPostagem] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodSIGEPContratos] [int] not null default 0,
    [CodSIGEPContratosCartaoPostagem] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SigiClientes]') is null create table [dbo].[TAB_SigiClientes] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SigiConfiguracoes]') is null create table [dbo].[TAB_SigiConfiguracoes] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodOrdensServicosNewTipos] [int] not null default 0,
    [CodProdutosPrecosTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SigiPendencias]') is null create table [dbo].[TAB_SigiPendencias] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SigiPendenciasProdutos]') is null create table [dbo].[TAB_SigiPendenciasProdutos] (
    [Cod] [int] not null identity,
    [CodSigiPendencias] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SigiProdutos]') is null create table [dbo].[TAB_SigiProdutos] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_SubCentrosCusto]') is null create table [dbo].[TAB_SubCentrosCusto] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Situacao] [tinyint] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TabelasFonteDados]') is null create table [dbo].[TAB_TabelasFonteDados] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TabelasFonteDadosColunas]') is null create table [dbo].[TAB_TabelasFonteDadosColunas] (
    [Cod] [int] not null identity,
    [CodTabelasFonteDados] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TabelasFonteDadosPermissoes]') is null create table [dbo].[TAB_TabelasFonteDadosPermissoes] (
    [Cod] [int] not null identity,
    [CodTabelasFonteDados] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Tarefas]') is null create table [dbo].[TAB_Tarefas] (
    [Cod] [int] not null identity,
    [CodStatusTarefa] [int] null,
    [CodTarefasTipos] [int] not null default 0,
    [CodAtividades] [int] null,
    [CodAtividadesGrupos] [int] not null default 0,
    [CodConfiguracoesSprint] [int] null,
    [Data] [datetime] not null,
    [HoraCriacao] [time](7) null,
    [CodContas] [int] null,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosSolicitante] [int] null,
    [Titulo] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    [Previsao] [datetime] not null,
    [PrevisaoFim] [datetime] null,
    [Estimativa] [datetime] null,
    [EmAtendimento] [bit] null,
    [Concluida] [bit] not null default 0,
    [DataFechamento] [datetime] null,
    [CodUsuarioConfirmacaoCancelamentoReagendamento] [int] null,
    [DataConfirmacaoCancelamentoReagendamento] [datetime] null,
    [Observacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TarefasAzureDevops]') is null create table [dbo].[TAB_TarefasAzureDevops] (
    [Cod] [int] not null,
    [IdAzureDevops] [int] not null default 0,
    [PlanningPoker] [int] null,
    [OriginalEstimate] [int] null,
    [Remaining] [int] null,
    [Completed] [int] null,
    [Tags] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TarefasTempos]') is null create table [dbo].[TAB_TarefasTempos] (
    [Cod] [int] not null identity,
    [CodTarefas] [int] not null default 0,
    [DataInicio] [datetime] null,
    [HoraInicio] [nvarchar](max) null,
    [DataFim] [datetime] null,
    [HoraFim] [nvarchar](max) null,
    [Tempo] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TarefasTipos]') is null create table [dbo].[TAB_TarefasTipos] (
    [Cod] [int] not null identity,
    [PermiteConfirmarTarefa] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Telefones]') is null create table [dbo].[TAB_Telefones] (
    [Cod] [int] not null identity,
    [Tabela] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [DescricaoTelefone] [nvarchar](max) null,
    [CodTelefonesTipos] [int] null,
    [CodCadastro] [int] null,
    [EnviarSMS] [bit] null,
    [FinalidadeEnvioMensagem] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TelefonesTipos]') is null create table [dbo].[TAB_TelefonesTipos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TemplatesMensagens]') is null create table [dbo].[TAB_TemplatesMensagens] (
    [Cod] [int] not null identity,
    [Nome] [nvarchar](max) null,
    [IdUploadArquivo] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [Corpo] [nvarchar](max) null,
    [Motivo] [nvarchar](max) null,
    [MediaType] [nvarchar](max) null,
    [Categoria] [int] not null default 0,
    [Cabecalho] [int] not null default 0,
    [Midia] [int] not null default 0,
    [Status] [int] not null default 0,
    [Ativo] [bit] not null default 0,
    [IDTemplateWhatsapp] [nvarchar](max) null,
    [CodConfiguradorProvedores] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TemplatesMensagensComponentes]') is null create table [dbo].[TAB_TemplatesMensagensComponentes] (
    [Cod] [int] not null identity,
    [Nome] [nvarchar](max) null,
    [TipoComponente] [int] not null default 0,
    [CodTemplatesMensagens] [int] not null default 0,
    [Valor] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TemplatesMensagensProvedores]') is null create table [dbo].[TAB_TemplatesMensagensProvedores] (
    [Cod] [int] not null identity,
    [CodTemplatesMensagens] [int] not null default 0,
    [CodConfiguradorProvedores] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TiposAplicacaoAgrotoxicos]') is null create table [dbo].[TAB_TiposAplicacaoAgrotoxicos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TokenAPI]') is null create table [dbo].[TAB_TokenAPI] (
    [Cod] [int] not null identity,
    [TipoAPI] [int] not null default 0,
    [Chave] [nvarchar](max) null,
    [DispositivoVinculado] [nvarchar](max) null,
    [CodUsuarios] [int] null,
    [Token] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TokenAPIQuerySQL]') is null create table [dbo].[TAB_TokenAPIQuerySQL] (
    [Cod] [int] not null identity,
    [CodTokenAPI] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [QuerySQL] [nvarchar](max) null,
    [Tipo] [int] not null default 0,
    [TipoRetorno] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TratamentosSementes]') is null create table [dbo].[TAB_TratamentosSementes] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [CodSementesTratamentos] [int] not null default 0,
    [DataTratamento] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_TratamentosSementesLotes]') is null create table [dbo].[TAB_TratamentosSementesLotes] (
    [Cod] [int] not null identity,
    [CodTratamentosSementes] [int] not null default 0,
    [Lote] [nvarchar](max) null,
    [QuantidadeTratada] [decimal](18, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Umidade]') is null create table [dbo].[TAB_Umidade] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [PercentualInicial] [money] not null default 0,
    [PercentualFinal] [money] not null default 0,
    [CodCulturasTiposUmidade] [int] null,
    [ValorTaxaRecebimentoSC] [money] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_Usuarios]') is null create table [dbo].[TAB_Usuarios] (
    [Cod] [int] not null identity,
    [Login] [nvarchar](max) null,
    [PermiteAcessoMobile] [bit] not null default 0,
    [UsuarioAzureDevops] [nvarchar](max) null,
    [SenhaNew] [nvarchar](max) null,
    [SenhaLiberacaoNew] [nvarchar](max) null,
    [PercentualDescontoMaximoSenhaLiberacao] [decimal](5, 2) null,
    [CodEmpresas] [int] null,
    [CodFuncionarios] [int] null,
    [CodContaCRM] [int] not null default 0,
    [CodGerenciadoresComunicacaoWeb] [int] null,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    [CodContatos] [int] not null default 0,
    [TokenPATAzureDevops] [nvarchar](max) null,
    [Email] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [SenhaLiberacao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosAcessos]') is null create table [dbo].[TAB_UsuariosAcessos] (
    [Cod] [int] not null identity,
    [CodMenu] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosAcessosMobile]') is null create table [dbo].[TAB_UsuariosAcessosMobile] (
    [Cod] [int] not null identity,
    [CodMenuMobile] [int] not null default 0,
    [CodUsuarios] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosBancos]') is null create table [dbo].[TAB_UsuariosBancos] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodUsuariosGrupos] [int] null,
    [CodBancos] [int] not null default 0,
    [RealizaMovimentacao] [bit] not null default 0,
    [EmissaoBoletos] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosBibliotecaConteudoStatusCRM]') is null create table [dbo].[TAB_UsuariosBibliotecaConteudoStatusCRM] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    [CodBibliotecaConteudoStatus] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosCondicoes]') is null create table [dbo].[TAB_UsuariosCondicoes] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] null,
    [CodCondicoes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosEmpresas]') is null create table [dbo].[TAB_UsuariosEmpresas] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosFuncionarios]') is null create table [dbo].[TAB_UsuariosFuncionarios] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    [CodFuncionarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosGraosBalanca]') is null create table [dbo].[TAB_UsuariosGraosBalanca] (
    [Cod] [int] not null identity,
    [CodGraosBalanca] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosGrupos]') is null create table [dbo].[TAB_UsuariosGrupos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosGruposCRM]') is null create table [dbo].[TAB_UsuariosGruposCRM] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodAtividadesGrupos] [int] not null default 0,
    [CodTipoAtividadePadraoCRM] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosGruposUsuarios]') is null create table [dbo].[TAB_UsuariosGruposUsuarios] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosHorasBloqueio]') is null create table [dbo].[TAB_UsuariosHorasBloqueio] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosMenu]') is null create table [dbo].[TAB_UsuariosMenu] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodMenu] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosNaturezaOperacao]') is null create table [dbo].[TAB_UsuariosNaturezaOperacao] (
    [Cod] [int] not null identity,
    [CodNaturezaOperacao] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] null,
    [BloquearLancamento] [bit] not null default 0,
    [BloquearConsulta] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosOrdensServicosNewStatus]') is null create table [dbo].[TAB_UsuariosOrdensServicosNewStatus] (
    [Cod] [int] not null identity,
    [CodOrdensServicosNewStatus] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPedidosStatus]') is null create table [dbo].[TAB_UsuariosPedidosStatus] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    [CodPedidosStatus] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPedidosStatusLogistica]') is null create table [dbo].[TAB_UsuariosPedidosStatusLogistica] (
    [Cod] [int] not null identity,
    [CodPedidosStatusLogistica] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPermissoes]') is null create table [dbo].[TAB_UsuariosPermissoes] (
    [Cod] [int] not null identity,
    [BloquearContasReceber] [int] null,
    [BloquearContasPagar] [int] null,
    [MostraCusto] [bit] null,
    [BloquearAcessoCadastroFornecedores] [bit] null,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] null,
    [BloquearAlteracaoTitulos] [bit] not null default 0,
    [PermiteVisualizarRegistrosFuncionarios] [tinyint] not null default 0,
    [PermiteRealizarLiberacaoRemota] [bit] null,
    [PermiteCadastrarSenhaLiberacaoBaixaTitulos] [int] null,
    [PermiteCadastrarSenhaLiberacaoCancExcluDocumentos] [int] null,
    [PermiteCadastrarSenhaLiberacaoClientesDevedores] [int] null,
    [PermiteCadastrarSenhaLiberacaoExclItensOS] [int] null,
    [PermiteCadastrarSenhaLiberacaoLimiteCredito] [int] null,
    [PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada] [int] null,
    [PermiteCadastrarSenhaLiberacaoPrecoMinimo] [int] null,
    [UsarControleFechamentoCaixa] [tinyint] null,
    [UsarControleFechamentoCaixaPDVOffline] [bit] null,
    [PermiteRealizarConferenciaCaixaCego] [bit] null,
    [PermiteRealizarImpressaoAposLancamentoCaixaCego] [bit] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPermissoesCRM]') is null create table [dbo].[TAB_UsuariosPermissoesCRM] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    [MostrarApenasDadosCanal] [bit] not null default 0,
    [PermiteVisualizarRegistrosUsuariosCRM] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPermissoesCRMAtividadesTiposCampos]') is null create table [dbo].[TAB_UsuariosPermissoesCRMAtividadesTiposCampos] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodAtividadesGrupos] [int] not null default 0,
    [Titulo] [tinyint] not null default 0,
    [Descricao] [tinyint] not null default 0,
    [Solicitante] [tinyint] not null default 0,
    [Prioridade] [tinyint] not null default 0,
    [Sprint] [tinyint] not null default 0,
    [Acompanhamento] [tinyint] not null default 0,
    [DataPrevisao] [tinyint] not null default 0,
    [TempoEstimado] [tinyint] not null default 0,
    [Contrato] [tinyint] not null default 0,
    [Itens_Produtos] [tinyint] not null default 0,
    [Arquivos] [tinyint] not null default 0,
    [Documentos] [tinyint] not null default 0,
    [Valor] [tinyint] not null default 0,
    [Produtos] [tinyint] not null default 0,
    [Qualificacao] [tinyint] not null default 0,
    [Projeto] [tinyint] not null default 0,
    [Dados_de_Acesso] [tinyint] not null default 0,
    [Responsavel] [tinyint] not null default 0,
    [ProdutosFilhosCRM] [tinyint] not null default 0,
    [DescricaoInterna] [tinyint] not null default 0,
    [Analise] [tinyint] not null default 0,
    [Solucao] [tinyint] not null default 0,
    [Participantes] [tinyint] not null default 0,
    [Matriz] [tinyint] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos]') is null create table [dbo].[TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodAtividadesGrupos] [int] not null default 0,
    [CodCamposEspecificos] [int] not null default 0,
    [Valor] [tinyint] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas]') is null create table [dbo].[TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodUsuariosPermissoes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosPreVendaStatus]') is null create table [dbo].[TAB_UsuariosPreVendaStatus] (
    [Cod] [int] not null identity,
    [CodPreVendaStatus] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosProdutosPrecosTipos]') is null create table [dbo].[TAB_UsuariosProdutosPrecosTipos] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] null,
    [CodProdutosPrecosTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosRastreamento]') is null create table [dbo].[TAB_UsuariosRastreamento] (
    [Cod] [int] not null identity,
    [Data] [datetime] not null,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_UsuariosSetores]') is null create table [dbo].[TAB_UsuariosSetores] (
    [Cod] [int] not null identity,
    [CodSetores] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosGrupos] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ValesPresente]') is null create table [dbo].[TAB_ValesPresente] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodNotasGeracao] [int] not null default 0,
    [CodNotasUtilizacao] [int] null,
    [IDValePresente] [nvarchar](max) null,
    [Valor] [decimal](15, 2) not null default 0,
    [DataEmissao] [datetime] not null,
    [DataValidade] [datetime] not null,
    [DataUtilizacao] [datetime] null,
    [Situacao] [nvarchar](max) null,
    [DataCancelamento] [datetime] null,
    [MotivoCancelamento] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_VendasMensal]') is null create table [dbo].[TAB_VendasMensal] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodVendedores] [int] not null default 0,
    [AnoMes] [nvarchar](max) null,
    [CodProdutos] [int] not null default 0,
    [Quantidade] [decimal](15, 2) not null default 0,
    primary key ([Cod])
);
if object_id(N'[dbo].[VIEW_ExpedicaoItensPesos]') is null create table [dbo].[VIEW_ExpedicaoItensPesos] (
    [CodExpedicaoItens] [int] not null identity,
    [PesoBruto] [money] null,
    [PesoLiquido] [money] null,
    [CodEmpresas] [int] not null default 0,
    [CodProdutos] [int] null,
    primary key ([CodExpedicaoItens])
);
if object_id(N'[dbo].[VIEW_ProdutosEstoqueClientes]') is null create table [dbo].[VIEW_ProdutosEstoqueClientes] (
    [CodProdutos] [int] not null,
    [CodEmpresas] [int] not null,
    [TipoEstoque] [tinyint] not null,
    [CodClientes] [int] not null,
    [EstoqueAtual] [money] not null default 0,
    [Custo] [decimal](38, 6) not null default 0,
    [CustoMedio] [decimal](38, 6) not null default 0,
    [CustoCotacaoLiquido] [decimal](38, 6) not null default 0,
    [CustoBaseAVista] [decimal](38, 6) not null default 0,
    primary key ([CodProdutos], [CodEmpresas], [TipoEstoque], [CodClientes])
);
if object_id(N'[dbo].[VIEW_ProdutosEstoqueLoteClientes]') is null create table [dbo].[VIEW_ProdutosEstoqueLoteClientes] (
    [CodProdutos] [int] not null,
    [CodEmpresas] [int] not null,
    [TipoEstoque] [tinyint] not null,
    [CodClientes] [int] not null,
    [Lote] [nvarchar](128) not null,
    [EstoqueAtual] [money] not null default 0,
    [Custo] [decimal](38, 6) not null default 0,
    [CustoMedio] [decimal](38, 6) not null default 0,
    [CustoCotacaoLiquido] [decimal](38, 6) not null default 0,
    [CustoBaseAVista] [decimal](38, 6) not null default 0,
    primary key ([CodProdutos], [CodEmpresas], [TipoEstoque], [CodClientes], [Lote])
);
if object_id(N'[dbo].[VIEW_SaldoVendaEntregaFuturaPeriodo]') is null create table [dbo].[VIEW_SaldoVendaEntregaFuturaPeriodo] (
    [CodEmpresas] [int] not null,
    [CodProdutos] [int] not null,
    [DataEmissao] [datetime] not null,
    [Saldo] [money] not null default 0,
    primary key ([CodEmpresas], [CodProdutos], [DataEmissao])
);
if object_id(N'[dbo].[VIEW_SenhasLiberacaoValida]') is null create table [dbo].[VIEW_SenhasLiberacaoValida] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[dbo].[VIEW_TipoEstoqueNaturezaOperacao]') is null create table [dbo].[VIEW_TipoEstoqueNaturezaOperacao] (
    [CodNaturezaOperacao] [int] not null,
    [TipoEstoque] [int] not null,
    [ControlarEstoque] [nvarchar](128) not null,
    primary key ([CodNaturezaOperacao], [TipoEstoque], [ControlarEstoque])
);
if object_id(N'[dbo].[TAB_ContabilidadePlano]') is null create table [dbo].[TAB_ContabilidadePlano] (
    [Cod] [int] not null,
    [CodEmpresas] [int] null,
    [Descricao] [varchar](100) null,
    [Graus] [int] null,
    [NrGrau1] [int] null,
    [NrGrau2] [int] null,
    [NrGrau3] [int] null,
    [NrGrau4] [int] null,
    [NrGrau5] [int] null,
    [NrGrau6] [int] null,
    [NrGrau7] [int] null,
    [NrGrau8] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContabilidadeIntegracaoNaturezas]') is null create table [dbo].[TAB_ContabilidadeIntegracaoNaturezas] (
    [Cod] [int] not null,
    [CodEmpresas] [int] null,
    [CodNaturezaOperacao] [int] null,
    [Conta_Valor_LiquidoD] [int] null,
    [Conta_Valor_LiquidoC] [int] null,
    [CodHistoricos_Liquido] [int] null,
    [Conta_Valor_ProdutoD] [int] null,
    [Conta_Valor_ProdutoC] [int] null,
    [CodHistoricos_Produto] [int] null,
    [Conta_Valor_DescontoD] [int] null,
    [Conta_Valor_DescontoC] [int] null,
    [CodHistoricos_Desconto] [int] null,
    [Conta_Valor_FreteD] [int] null,
    [Conta_Valor_FreteC] [int] null,
    [CodHistoricos_Frete] [int] null,
    [Conta_Valor_DespesaD] [int] null,
    [Conta_Valor_DespesaC] [int] null,
    [CodHistoricos_Despesa] [int] null,
    [Conta_Valor_ICMSD] [int] null,
    [Conta_Valor_ICMSC] [int] null,
    [CodHistoricos_ICMS] [int] null,
    [Conta_Valor_IPID] [int] null,
    [Conta_Valor_IPIC] [int] null,
    [CodHistoricos_IPI] [int] null,
    [Conta_Valor_AcrescimoD] [int] null,
    [Conta_Valor_AcrescimoC] [int] null,
    [CodHistoricos_Acrescimo] [int] null,
    [Conta_Valor_ServicoD] [int] null,
    [Conta_Valor_ServicoC] [int] null,
    [CodHistoricos_Servico] [int] null,
    [Conta_Valor_IrrfD] [int] null,
    [Conta_Valor_IrrfC] [int] null,
    [CodHistoricos_Irrf] [int] null,
    [Conta_Valor_InssD] [int] null,
    [Conta_Valor_InssC] [int] null,
    [CodHistoricos_Inss] [int] null,
    [Conta_Valor_IssD] [int] null,
    [Conta_Valor_IssC] [int] null,
    [CodHistoricos_Iss] [int] null,
    [Conta_Valor_ICMSSTD] [int] null,
    [Conta_Valor_ICMSSTC] [int] null,
    [CodHistoricos_ICMSST] [int] null,
    [Conta_Valor_ProdutoLiquidoD] [int] null,
    [Conta_Valor_ProdutoLiquidoC] [int] null,
    [CodHistoricos_ProdutoLiquido] [int] null,
    [Conta_Valor_ProdutoCustoD] [int] null,
    [Conta_Valor_ProdutoCustoC] [int] null,
    [CodHistoricos_ProdutoCusto] [int] null,
    [Conta_Valor_PisD] [int] null,
    [Conta_Valor_PisC] [int] null,
    [CodHistoricos_Pis] [int] null,
    [Conta_Valor_CofinsD] [int] null,
    [Conta_Valor_CofinsC] [int] null,
    [CodHistoricos_Cofins] [int] null,
    [Conta_Valor_FunruralD] [int] null,
    [Conta_Valor_FunruralC] [int] null,
    [CodHistoricos_Funrural] [int] null,
    primary key ([Cod])
);
if object_id(N'[dbo].[TAB_ContabilidadeIntegracaoNotas]') is null create table [dbo].[TAB_ContabilidadeIntegracaoNotas] (
    [Cod] [int] not null,
    [CodEmpresas] [int] null,
    [CodNaturezaOperacao] [int] null,
    [Conta_Valor_Liquido] [int] null,
    [CodHistoricos_Liquido] [int] null,
    [DC_Liquido] [varchar](1) null,
    [Conta_Valor_Liquido2] [int] null,
    [CodHistoricos_Liquido2] [int] null,
    [DC_Liquido2] [varchar](1) null,
    [Conta_Valor_Produto] [int] null,
    [CodHistoricos_Produto] [int] null,
    [DC_Produto] [varchar](1) null,
    [Conta_Valor_Produto2] [int] null,
    [CodHistoricos_Produto2] [int] null,
    [DC_Produto2] [varchar](1) null,
    [Conta_Valor_Desconto] [int] null,
    [CodHistoricos_Desconto] [int] null,
    [DC_Desconto] [varchar](1) null,
    [Conta_Valor_Desconto2] [int] null,
    [CodHistoricos_Desconto2] [int] null,
    [DC_Desconto2] [varchar](1) null,
    [Conta_Valor_Frete] [int] null,
    [CodHistoricos_Frete] [int] null,
    [DC_Frete] [varchar](1) null,
    [Conta_Valor_Frete2] [int] null,
    [CodHistoricos_Frete2] [int] null,
    [DC_Frete2] [varchar](1) null,
    [Conta_Valor_Despesa] [int] null,
    [CodHistoricos_Despesa] [int] null,
    [DC_Despesa] [varchar](1) null,
    [Conta_Valor_Despesa2] [int] null,
    [CodHistoricos_Despesa2] [int] null,
    [DC_Despesa2] [varchar](1) null,
    [Conta_Valor_ICM] [int] null,
    [CodHistoricos_ICM] [int] null,
    [DC_ICM] [varchar](1) null,
    [Conta_Valor_ICM2] [int] null,
    [CodHistoricos_ICM2] [int] null,
    [DC_ICM2] [varchar](1) null,
    [Conta_Valor_IPI] [int] null,
    [CodHistoricos_IPI] [int] null,
    [DC_IPI] [varchar](1) null,
    [Conta_Valor_IPI2] [int] null,
    [CodHistoricos_IPI2] [int] null,
    [DC_IPI2] [varchar](1) null,
    [Conta_Valor_Acrescimo] [int] null,
    [CodHistoricos_Acrescimo] [int] null,
    [DC_Acrescimo] [varchar](1) null,
    [Conta_Valor_Acrescimo2] [int] null,
    [CodHistoricos_Acrescimo2] [int] null,
    [DC_Acrescimo2] [varchar](1) null,
    [Conta_Valor_Servico] [int] null,
    [CodHistoricos_Servico] [int] null,
    [DC_Servico] [varchar](1) null,
    [Conta_Valor_Servico2] [int] null,
    [CodHistoricos_Servico2] [int] null,
    [DC_Servico2] [varchar](1) null,
    [Conta_Valor_Irrf] [int] null,
    [CodHistoricos_Irrf] [int] null,
    [DC_Irrf] [varchar](1) null,
    [Conta_Valor_Irrf2] [int] null,
    [CodHistoricos_Irrf2] [int] null,
    [DC_Irrf2] [varchar](1) null,
    [Conta_Valor_Inss] [int] null,
    [CodHistoricos_Inss] [int] null,
    [DC_Inss] [varchar](1) null,
    [Conta_Valor_Inss2] [int] null,
    [CodHistoricos_Inss2] [int] null,
    [DC_Inss2] [varchar](1) null,
    [Conta_Valor_Iss] [int] null,
    [CodHistoricos_Iss] [int] null,
    [DC_Iss] [varchar](1) null,
    [Conta_Valor_Iss2] [int] null,
    [CodHistoricos_Iss2] [int] null,
    [DC_Iss2] [varchar](1) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_Atividades]') is null create table [crm].[TAB_Atividades] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [CodProjetos] [int] null,
    [CodAtividadesGrupos] [int] not null default 0,
    [CodContas] [int] null,
    [CodSLA] [int] null,
    [CodConfiguracoesSprint] [int] null,
    [CodAtividadesTipos] [int] null,
    [CodAtividadesPrioridades] [int] null,
    [CodProjetosEtapas] [int] null,
    [Descricao] [nvarchar](max) null,
    [DescricaoInterna] [nvarchar](max) null,
    [Analise] [nvarchar](max) null,
    [Solucao] [nvarchar](max) null,
    [Finalizada] [bit] null,
    [IdIntegracaoAzureDevops] [int] null,
    [CodProdutos] [int] null,
    [CodProdutosItem] [int] null,
    [CodProdutosSubItem] [int] null,
    [CodProdutosQuartoNivel] [int] null,
    [CodUsuariosResponsavel] [int] null,
    [HorasOrcadas] [decimal](18, 2) null,
    [Titulo] [nvarchar](max) null,
    [DataAbertura] [datetime] null,
    [DataPrevisao] [datetime] null,
    [CodUsuariosSolicitante] [int] null,
    [Status] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesAcompanhamento]') is null create table [crm].[TAB_AtividadesAcompanhamento] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesAlteracoesPrevisao]') is null create table [crm].[TAB_AtividadesAlteracoesPrevisao] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesAlteracoesPrioridades]') is null create table [crm].[TAB_AtividadesAlteracoesPrioridades] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    [CodAtividadesPrioridades] [int] not null default 0,
    [Motivo] [nvarchar](max) null,
    [Data] [datetime] not null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesArquivos]') is null create table [crm].[TAB_AtividadesArquivos] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] null,
    [CodUsuarios] [int] null,
    [Descricao] [nvarchar](max) null,
    [NomeArquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesAvaliacoes]') is null create table [crm].[TAB_AtividadesAvaliacoes] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesBibliotecaConteudo]') is null create table [crm].[TAB_AtividadesBibliotecaConteudo] (
    [Cod] [int] not null identity,
    [CodBibliotecaConteudo] [int] not null default 0,
    [CodUsuarios] [int] null,
    [CodAtividades] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesCamposEspecificosNew]') is null create table [crm].[TAB_AtividadesCamposEspecificosNew] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesCards]') is null create table [crm].[TAB_AtividadesCards] (
    [Cod] [int] not null identity,
    [CodAtividadesTipos] [int] null,
    [Descricao] [nvarchar](max) null,
    [ListarAtividadesSomenteClienteSelecionado] [bit] not null default 0,
    [ListarAtividadesSomenteItemSelecionado] [bit] not null default 0,
    [OrigemInformacao] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesDocumentos]') is null create table [crm].[TAB_AtividadesDocumentos] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesGrupos]') is null create table [crm].[TAB_AtividadesGrupos] (
    [Cod] [int] not null identity,
    [CodCamposEspecificosConfigurador] [int] not null default 0,
    [CodAtividadesStatusAberta] [int] null,
    [CodAtividadesStatusAbertaEmProjeto] [int] null,
    [CodStatusPadraoReaberturaAtividade] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesGruposMatriz]') is null create table [crm].[TAB_AtividadesGruposMatriz] (
    [Cod] [int] not null identity,
    [CodAtividadesGrupos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesGruposMatrizCriteriosEntrada]') is null create table [crm].[TAB_AtividadesGruposMatrizCriteriosEntrada] (
    [Cod] [int] not null identity,
    [CodAtividadesGruposMatriz] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesGruposMatrizCriteriosEntradaEscalas]') is null create table [crm].[TAB_AtividadesGruposMatrizCriteriosEntradaEscalas] (
    [Cod] [int] not null identity,
    [CodAtividadesGruposMatrizCriteriosEntrada] [int] not null default 0,
    [Peso] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Ativo] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesGruposMatrizCriteriosSaida]') is null create table [crm].[TAB_AtividadesGruposMatrizCriteriosSaida] (
    [Cod] [int] not null identity,
    [CodAtividadesGruposMatriz] [int] not null default 0,
    [CodAtividadesPrioridades] [int] not null default 0,
    [ValorInicialFaixaPeso] [int] not null default 0,
    [ValorFinalFaixaPeso] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesGruposTagS]') is null create table [crm].[TAB_AtividadesGruposTagS] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesHistorico]') is null create table [crm].[TAB_AtividadesHistorico] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    [Titulo] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [DescricaoInterna] [nvarchar](max) null,
    [Analise] [nvarchar](max) null,
    [Solucao] [nvarchar](max) null,
    [Data] [datetime] not null,
    [CodUsuarios] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesLog]') is null create table [crm].[TAB_AtividadesLog] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    [Status] [int] null,
    [CodUsuarios] [int] null,
    [Data] [datetime] null,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesLogTempo]') is null create table [crm].[TAB_AtividadesLogTempo] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesMatriz]') is null create table [crm].[TAB_AtividadesMatriz] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] not null default 0,
    [CodAtividades] [int] null,
    [CodAtividadesGruposMatrizCriteriosEntradaEscalas] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesParticipantes]') is null create table [crm].[TAB_AtividadesParticipantes] (
    [Cod] [int] not null identity,
    [CodAtividades] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesPrioridades]') is null create table [crm].[TAB_AtividadesPrioridades] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesProdutos]') is null create table [crm].[TAB_AtividadesProdutos] (
    [Cod] [int] not null identity,
    [Quantidade] [decimal](9, 2) null,
    [Valor] [decimal](9, 2) null,
    [Desconto] [decimal](9, 2) null,
    [Total] [decimal](9, 2) null,
    [CodProdutos] [int] not null default 0,
    [CodAtividades] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesStatus]') is null create table [crm].[TAB_AtividadesStatus] (
    [Cod] [int] not null identity,
    [CodAtividadesGrupos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesStatusTarefasTipos]') is null create table [crm].[TAB_AtividadesStatusTarefasTipos] (
    [Cod] [int] not null identity,
    [CodAtividadesStatus] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesTags]') is null create table [crm].[TAB_AtividadesTags] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesTipos]') is null create table [crm].[TAB_AtividadesTipos] (
    [cod] [int] not null identity,
    [CodAtividadesGrupos] [int] not null default 0,
    [CodPai] [int] null,
    [TipoContabilizacaoHorasProjeto] [int] null,
    primary key ([cod])
);
if object_id(N'[crm].[TAB_AtividadesTiposCampos]') is null create table [crm].[TAB_AtividadesTiposCampos] (
    [Cod] [int] not null identity,
    [CodAtividadesTipos] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesTiposCamposEspecificos]') is null create table [crm].[TAB_AtividadesTiposCamposEspecificos] (
    [Cod] [int] not null identity,
    [CodCamposEspecificos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesTiposStatus]') is null create table [crm].[TAB_AtividadesTiposStatus] (
    [Cod] [int] not null identity,
    [CodAtividadesStatus] [int] not null default 0,
    [CodAtividadesTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_AtividadesVinculos]') is null create table [crm].[TAB_AtividadesVinculos] (
    [CodAtividadesAntecessor] [int] not null,
    [CodAtividadesSucessor] [int] not null,
    primary key ([CodAtividadesAntecessor], [CodAtividadesSucessor])
);
if object_id(N'[crm].[TAB_BibliotecaConteudo]') is null create table [crm].[TAB_BibliotecaConteudo] (
    [Cod] [int] not null identity,
    [CodClientes] [int] null,
    [CodBibliotecaConteudoCategorias] [int] not null default 0,
    [CodBibliotecaConteudoStatus] [int] not null default 0,
    [CodProdutos] [int] null,
    [CodProdutosItem] [int] null,
    [CodProdutosSubItem] [int] null,
    [CodProdutosQuartoNivel] [int] null,
    [CodBibliotecaConteudoSubCategorias] [int] null,
    [Titulo] [nvarchar](max) null,
    [TempoTotalVideo] [int] null,
    [UrlVideoDropbox] [nvarchar](max) null,
    [CaminhoVideoDropbox] [nvarchar](max) null,
    [UrlCapaVideoDropbox] [nvarchar](max) null,
    [CaminhoCapaVideoDropbox] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_BibliotecaConteudoAnexos]') is null create table [crm].[TAB_BibliotecaConteudoAnexos] (
    [Cod] [int] not null identity,
    [CodBibliotecaConteudo] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_BibliotecaConteudoCategorias]') is null create table [crm].[TAB_BibliotecaConteudoCategorias] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_BibliotecaConteudoComentarios]') is null create table [crm].[TAB_BibliotecaConteudoComentarios] (
    [Cod] [int] not null identity,
    [CodBibliotecaConteudo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_BibliotecaConteudoRelacionadas]') is null create table [crm].[TAB_BibliotecaConteudoRelacionadas] (
    [Cod] [int] not null,
    [CodBibliotecaConteudo] [int] not null,
    [Ordem] [int] not null default 0,
    primary key ([Cod], [CodBibliotecaConteudo])
);
if object_id(N'[crm].[TAB_BibliotecaConteudoStatus]') is null create table [crm].[TAB_BibliotecaConteudoStatus] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_BibliotecaConteudoSubCategorias]') is null create table [crm].[TAB_BibliotecaConteudoSubCategorias] (
    [Cod] [int] not null identity,
    [CodBibliotecaConteudoCategorias] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_BibliotecaInteracoes]') is null create table [crm].[TAB_BibliotecaInteracoes] (
    [Cod] [int] not null identity,
    [CodBibliotecaConteudo] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_CanalAtendimento]') is null create table [crm].[TAB_CanalAtendimento] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_Categorias]') is null create table [crm].[TAB_Categorias] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_CategoriasSub]') is null create table [crm].[TAB_CategoriasSub] (
    [Cod] [int] not null identity,
    [CodCategorias] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ConfiguracoesAtividades]') is null create table [crm].[TAB_ConfiguracoesAtividades] (
    [Cod] [int] not null identity,
    [CodAtividadesStatus] [int] not null default 0,
    [State] [nvarchar](max) null,
    [CampoTextoInteracao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ConfiguracoesAzureDevops]') is null create table [crm].[TAB_ConfiguracoesAzureDevops] (
    [Cod] [int] not null identity,
    [Usuario] [nvarchar](max) null,
    [Senha] [nvarchar](max) null,
    [UrlAzureDevops] [nvarchar](max) null,
    [Organizacao] [nvarchar](max) null,
    [Projeto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ConfiguracoesSprint]') is null create table [crm].[TAB_ConfiguracoesSprint] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [DataInicio] [datetime] not null,
    [DataFim] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ConfiguracoesTarefas]') is null create table [crm].[TAB_ConfiguracoesTarefas] (
    [Cod] [int] not null identity,
    [CodTarefasTipos] [int] not null default 0,
    [Activity] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_Contas]') is null create table [crm].[TAB_Contas] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ContratosProdutosCRM]') is null create table [crm].[TAB_ContratosProdutosCRM] (
    [Cod] [int] not null identity,
    [CodContratos] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ModelosDocumentos]') is null create table [crm].[TAB_ModelosDocumentos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_OLA]') is null create table [crm].[TAB_OLA] (
    [Cod] [int] not null identity,
    [CodSLA] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_OLAAtividadesStatus]') is null create table [crm].[TAB_OLAAtividadesStatus] (
    [Cod] [int] not null identity,
    [CodOLA] [int] not null default 0,
    [CodAtividadesStatus] [int] not null default 0,
    [CodAtividadesTipos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_Produtos]') is null create table [crm].[TAB_Produtos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_Projetos]') is null create table [crm].[TAB_Projetos] (
    [Cod] [int] not null identity,
    [CodClientes] [int] not null default 0,
    [CodAtividadesGrupos] [int] not null default 0,
    [CodProjetosTipos] [int] not null default 0,
    [CodProjetosStatus] [int] not null default 0,
    [HorasPrevista] [int] null,
    [Descricao] [nvarchar](max) null,
    [CodUsuariosResponsavel] [int] not null default 0,
    [CodContatosPatrocinador] [int] null,
    [CodContatosResponsavelTecnico] [int] null,
    [DataCriacao] [datetime] not null,
    [DataFinalizacao] [datetime] null,
    [DataPrevisaoEntrega] [datetime] null,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosAgenda]') is null create table [crm].[TAB_ProjetosAgenda] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [CodUsuariosResponsavel] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [DataHoraInicio] [datetime] not null,
    [DataHoraFim] [datetime] null,
    [TAB_Contatos_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosAlteracoesPrevisao]') is null create table [crm].[TAB_ProjetosAlteracoesPrevisao] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [DataAlteracao] [datetime] not null,
    [NovaDataPrevisao] [datetime] not null,
    [AntigaDataPrevisao] [datetime] null,
    [Motivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosArquivos]') is null create table [crm].[TAB_ProjetosArquivos] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Arquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosEtapas]') is null create table [crm].[TAB_ProjetosEtapas] (
    [Cod] [int] not null identity,
    [DataPrevisao] [datetime] not null,
    [CodProjetos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Nivel] [nvarchar](max) null,
    [MinutosPrevistos] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosEtapasAlteracoesPrevisao]') is null create table [crm].[TAB_ProjetosEtapasAlteracoesPrevisao] (
    [Cod] [int] not null identity,
    [CodProjetosEtapas] [int] not null default 0,
    [CodUsuarios] [int] not null default 0,
    [DataAlteracao] [datetime] not null,
    [NovaDataPrevisao] [datetime] not null,
    [AntigaDataPrevisao] [datetime] null,
    [Motivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosMembros]') is null create table [crm].[TAB_ProjetosMembros] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [CodUsuariosResponsavel] [int] not null default 0,
    [Funcao] [nvarchar](max) null,
    [PercentualComissao] [decimal](18, 2) null,
    [TAB_Contatos_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosNoticias]') is null create table [crm].[TAB_ProjetosNoticias] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [CodContatos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Texto] [nvarchar](max) null,
    [DataCriacao] [datetime] not null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosRecursos]') is null create table [crm].[TAB_ProjetosRecursos] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosRequisitos]') is null create table [crm].[TAB_ProjetosRequisitos] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Prioridade] [int] not null default 0,
    [Texto] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosRiscos]') is null create table [crm].[TAB_ProjetosRiscos] (
    [Cod] [int] not null identity,
    [CodProjetos] [int] not null default 0,
    [CodProjetosRiscosTipos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [RiscoSuperado] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosRiscosTipos]') is null create table [crm].[TAB_ProjetosRiscosTipos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [Cor] [nvarchar](max) null,
    [Nivel] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosStatus]') is null create table [crm].[TAB_ProjetosStatus] (
    [Cod] [int] not null identity,
    [Finalizado] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_ProjetosTipos]') is null create table [crm].[TAB_ProjetosTipos] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_SLA]') is null create table [crm].[TAB_SLA] (
    [Cod] [int] not null identity,
    [CodAtividadesGrupos] [int] null,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_SLAAtividadesTipos]') is null create table [crm].[TAB_SLAAtividadesTipos] (
    [Cod] [int] not null identity,
    [Horas] [decimal](4, 2) null,
    [CodSLA] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_SLATags]') is null create table [crm].[TAB_SLATags] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodSLA] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[TAB_UsuariosCRM]') is null create table [crm].[TAB_UsuariosCRM] (
    [Cod] [int] not null identity,
    [CodUsuariosGrupos] [int] null,
    [CodUsuarios] [int] not null default 0,
    [CodUsuariosCRM] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[crm].[VIEW_ContatosResponsaveis]') is null create table [crm].[VIEW_ContatosResponsaveis] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_Atividades]') is null create table [agro].[TAB_Atividades] (
    [Cod] [int] not null identity,
    [Area] [money] null,
    [CodAtividadesProcedimentos] [int] not null default 0,
    [CodEmpreendimentos] [int] not null default 0,
    [CodAtividadesStatus] [int] not null default 0,
    [CodTalhoes] [int] not null default 0,
    [CodPropriedades] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[agro].[Tab_AtividadesInsumos]') is null create table [agro].[Tab_AtividadesInsumos] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodProdutos] [int] null,
    [CodAtividades] [int] null,
    [CodUsuarios] [int] null,
    [Quantidade] [money] not null default 0,
    [ValorCusto] [decimal](20, 8) null,
    [TAB_Produtos_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_AtividadesProcedimentos]') is null create table [agro].[TAB_AtividadesProcedimentos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_AtividadesStatus]') is null create table [agro].[TAB_AtividadesStatus] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_AtividadesTalhoes]') is null create table [agro].[TAB_AtividadesTalhoes] (
    [Cod] [int] not null identity,
    [Area] [money] null,
    [CodTalhoes] [int] not null default 0,
    [CodAtividades] [int] null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_Empreendimentos]') is null create table [agro].[TAB_Empreendimentos] (
    [Cod] [int] not null identity,
    [CodPropriedades] [int] not null default 0,
    [CodStatus] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_EmpreendimentosTalhoes]') is null create table [agro].[TAB_EmpreendimentosTalhoes] (
    [Cod] [int] not null identity,
    [CodEmpreendimentos] [int] not null default 0,
    [CodUsuarios] [int] null,
    [CodTalhoes] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_OcorrenciasImagens]') is null create table [agro].[TAB_OcorrenciasImagens] (
    [Cod] [int] not null identity,
    [CodOcorrencias] [int] not null default 0,
    [NomeArquivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_Propriedades]') is null create table [agro].[TAB_Propriedades] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodPropriedades] [int] null,
    [TAB_Cidades_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_PropriedadesEmpresas]') is null create table [agro].[TAB_PropriedadesEmpresas] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodPropriedades] [int] not null default 0,
    [CodEmpresas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[agro].[TAB_Talhoes]') is null create table [agro].[TAB_Talhoes] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [CodPropriedades] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_ART]') is null create table [agrotoxico].[TAB_ART] (
    [Cod] [int] not null identity,
    [UsuarioIntegracoesEstaduais] [nvarchar](max) null,
    [SenhaIntegracoesEstaduais] [nvarchar](max) null,
    [CertificadoDigital] [varbinary](max) null,
    [SenhaCertificadoDigital] [nvarchar](max) null,
    [AssinarDigitalmenteQuandoEmiteReceita] [bit] null,
    [Descricao] [nvarchar](max) null,
    [CPF] [nvarchar](max) null,
    [CodCidades] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_ART_Controle]') is null create table [agrotoxico].[TAB_ART_Controle] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_Diagnosticos]') is null create table [agrotoxico].[TAB_Diagnosticos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [NomeComum] [nvarchar](max) null,
    [CodDiagnosticoIntegracaoReceituarioPortal] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_DiagnosticosIntegracoes]') is null create table [agrotoxico].[TAB_DiagnosticosIntegracoes] (
    [Cod] [int] not null identity,
    [CodDiagnosticos] [int] not null default 0,
    [TipoIntegracao] [int] not null default 0,
    [CodigoIntegracao] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_Equipamentos]') is null create table [agrotoxico].[TAB_Equipamentos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_NotasIntegracoes]') is null create table [agrotoxico].[TAB_NotasIntegracoes] (
    [Cod] [int] not null identity,
    [CodNotas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [Lote] [nvarchar](max) null,
    [IDIntegracao] [int] null,
    [TipoIntegracao] [int] not null default 0,
    [Integrado] [bit] not null default 0,
    [IntegradoCancelamento] [bit] null,
    [DataIntegracao] [datetime] null,
    [DataIntegracaoCancelamento] [datetime] null,
    [Motivo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_Receita]') is null create table [agrotoxico].[TAB_Receita] (
    [Cod] [int] not null identity,
    [Ativo] [bit] not null default 0,
    [CodCulturas] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [CodTiposAplicacaoAgrotoxicos] [int] not null default 0,
    [DosePotencial] [decimal](15, 4) not null default 0,
    [Epoca] [nvarchar](max) null,
    [ModalidadeAplicacao] [nvarchar](max) null,
    [IntervaloSeguranca] [nvarchar](max) null,
    [Fitoxidade] [nvarchar](max) null,
    [Toxidade] [nvarchar](max) null,
    [Formulacao] [nvarchar](max) null,
    [Concentracao] [nvarchar](max) null,
    [Orientacao] [nvarchar](max) null,
    [ConversorDose] [decimal](15, 4) not null default 0,
    [Observacoes] [nvarchar](max) null,
    [CodReceitaIntegracaoReceituarioPortal] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_ReceitaAgronomica]') is null create table [agrotoxico].[TAB_ReceitaAgronomica] (
    [Cod] [int] not null identity,
    [NumeroReceita] [nvarchar](max) null,
    [NumeroArt] [nvarchar](max) null,
    [CodEmpresas] [int] null,
    [CodArt] [int] null,
    [DataEmissao] [datetime] null,
    [Situacao] [nvarchar](max) null,
    [CodClientes] [int] null,
    [CodClientesInscricoes] [int] null,
    [CodClientesLocaisAplicacao] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_ReceitaAgronomicaArquivos]') is null create table [agrotoxico].[TAB_ReceitaAgronomicaArquivos] (
    [Cod] [int] not null identity,
    [Arquivo] [varbinary](max) null,
    [CodReceitaAgronomica] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_ReceitaAgronomicaIntegracoes]') is null create table [agrotoxico].[TAB_ReceitaAgronomicaIntegracoes] (
    [CodReceitaAgronomica] [int] not null,
    [TipoIntegracao] [int] not null default 0,
    [Integrado] [bit] not null default 0,
    [IntegradoCancelamento] [bit] null,
    [DataIntegracao] [datetime] null,
    [DataIntegracaoCancelamento] [datetime] null,
    [Motivo] [nvarchar](max) null,
    [NumeroReceita] [nvarchar](max) null,
    primary key ([CodReceitaAgronomica])
);
if object_id(N'[agrotoxico].[TAB_ReceitaAgronomicaRecomendacoes]') is null create table [agrotoxico].[TAB_ReceitaAgronomicaRecomendacoes] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [AreaTratar] [money] null,
    [Dosagem] [money] null,
    [CodProdutos] [int] null,
    [CodReceitaAgronomica] [int] not null default 0,
    [CodReceitaDiagnosticos] [int] not null default 0,
    [CodEquipamentos] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_ReceitaDiagnosticos]') is null create table [agrotoxico].[TAB_ReceitaDiagnosticos] (
    [Cod] [int] not null identity,
    [CodUsuarios] [int] null,
    [CodReceita] [int] null,
    [Dosagem] [decimal](15, 4) not null default 0,
    [CodDiagnosticos] [int] not null default 0,
    [CodUnidadesMedidasAreaTratar] [int] null,
    [CodUnidadesMedidasDosagem] [int] null,
    [Epoca] [nvarchar](max) null,
    [CodReceitaDiagnosticoIntegracaoReceituarioPortal] [int] null,
    [QuantidadeMaximaAplicacoes] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_TiposAplicacaoAgrotoxicos]') is null create table [agrotoxico].[TAB_TiposAplicacaoAgrotoxicos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [CodTipoAplicacaoIntegracaoReceituarioPortal] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_TiposAplicacaoAgrotoxicosEquipamentos]') is null create table [agrotoxico].[TAB_TiposAplicacaoAgrotoxicosEquipamentos] (
    [Cod] [int] not null identity,
    [CodEquipamentos] [int] not null default 0,
    [CodTiposAplicacaoAgrotoxicos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_TiposAplicacaoAgrotoxicosIntegracoes]') is null create table [agrotoxico].[TAB_TiposAplicacaoAgrotoxicosIntegracoes] (
    [Cod] [int] not null identity,
    [CodTiposAplicacaoAgrotoxicos] [int] not null default 0,
    [TipoIntegracao] [int] not null default 0,
    [CodigoIntegracao] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_UnidadesMedidas]') is null create table [agrotoxico].[TAB_UnidadesMedidas] (
    [Cod] [int] not null identity,
    [TipoUnidade] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [CodUnidadeMedidaIntegracaoReceituarioPortal] [int] null,
    primary key ([Cod])
);
if object_id(N'[agrotoxico].[TAB_UnidadesMedidasIntegracoes]') is null create table [agrotoxico].[TAB_UnidadesMedidasIntegracoes] (
    [Cod] [int] not null identity,
    [CodUnidadesMedidas] [int] not null default 0,
    [TipoIntegracao] [int] not null default 0,
    [CodigoIntegracao] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[est].[TAB_Notas]') is null create table [est].[TAB_Notas] (
    [Cod] [int] not null identity,
    [CodNotas] [int] null,
    [Tipo] [bit] null,
    [Situacao] [nvarchar](max) null,
    [CodEmpresas] [int] null,
    [Empresa] [nvarchar](max) null,
    [DataEmissao] [datetime] null,
    [NumeroNota] [bigint] null,
    [CodNaturezaOperacao] [int] null,
    [Natureza] [nvarchar](max) null,
    [VendaMercadorias] [bit] null,
    [CompraMercadorias] [bit] null,
    [DevolucaoNotaOrigem] [bit] null,
    [AquisicaoServicos] [bit] null,
    [PrestacaoServicos] [bit] null,
    [CodClientes] [int] null,
    [Cliente] [nvarchar](max) null,
    [CodCidades] [int] null,
    [Cidade] [nvarchar](max) null,
    [Estado] [nvarchar](max) null,
    [CodVendedor] [int] null,
    [Vendedor] [nvarchar](max) null,
    [CodNotasItens] [int] null,
    [CodProdutos] [int] null,
    [Produto] [nvarchar](max) null,
    [CodProdutosGrupos] [int] null,
    [NivelGrupo] [nvarchar](max) null,
    [CodCategorias] [int] null,
    [QuantidadeLiquida] [decimal](18, 2) null,
    [Valor] [decimal](18, 2) null,
    [ValorDevolucao] [decimal](18, 2) null,
    [ValorTotalDescontoFinanceiro] [decimal](18, 2) null,
    [CustoMedio] [decimal](18, 2) null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_Contas]') is null create table [frota].[TAB_Contas] (
    [Cod] [int] not null identity,
    [CodProdutos] [int] null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_Rotas]') is null create table [frota].[TAB_Rotas] (
    [Cod] [int] not null identity,
    [LatitudeOrigem] [numeric](18, 4) null,
    [LongitudeOrigem] [numeric](18, 4) null,
    [LatitudeDestino] [numeric](18, 4) null,
    [LongitudeDestino] [numeric](18, 4) null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_Rotas_Pontos]') is null create table [frota].[TAB_Rotas_Pontos] (
    [Cod] [int] not null identity,
    [CodCidades] [int] null,
    [Sequencia] [int] null,
    [Latitude] [numeric](18, 4) null,
    [Longitude] [numeric](18, 4) null,
    [CodRotas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_Rotas_PontosClientes]') is null create table [frota].[TAB_Rotas_PontosClientes] (
    [Cod] [int] not null identity,
    [Ordem] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodRotasPontos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_Veiculos]') is null create table [frota].[TAB_Veiculos] (
    [Cod] [int] not null identity,
    [CodSubCentrosCusto] [int] null,
    [Placa] [nvarchar](max) null,
    [IntegraViagemSofit] [bit] null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_VeiculosAbastecimentos]') is null create table [frota].[TAB_VeiculosAbastecimentos] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [ValorArla] [money] null,
    [OutrosValores] [money] null,
    [Quantidade] [decimal](18, 2) null,
    [KM] [decimal](18, 2) null,
    [CodClientesVeiculos] [int] null,
    [CodContas] [int] null,
    [CodVeiculos] [int] null,
    [CodViagens] [int] null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_VeiculosLancamentos]') is null create table [frota].[TAB_VeiculosLancamentos] (
    [Cod] [int] not null identity,
    [Valor] [money] null,
    [CodClientesVeiculos] [int] null,
    [CodContas] [int] null,
    [CodVeiculos] [int] null,
    [CodViagens] [int] null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_Viagens]') is null create table [frota].[TAB_Viagens] (
    [Cod] [int] not null identity,
    [CodClientesVeiculos] [int] null,
    [CodVeiculos] [int] null,
    [CodRota] [int] null,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[frota].[TAB_ViagensEntregas]') is null create table [frota].[TAB_ViagensEntregas] (
    [Cod] [int] not null identity,
    [ValorDesconto] [money] null,
    [ValorFrete] [money] null,
    [ValorRecebido] [money] null,
    [BaseCalculoComissao] [money] null,
    [PercentualComissao] [money] null,
    [CodViagens] [int] null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_DavLogs]') is null create table [paf].[TAB_DavLogs] (
    [Cod] [int] not null identity,
    [DataHora] [datetime] not null,
    [CodDAV] [int] not null default 0,
    [TipoDAV] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [Descricao] [nvarchar](max) null,
    [Quantidade] [decimal](19, 4) not null default 0,
    [ValorUnitario] [decimal](19, 4) not null default 0,
    [ValorDesconto] [decimal](19, 4) not null default 0,
    [ValorAcrescimo] [decimal](19, 4) not null default 0,
    [ValorTotal] [decimal](19, 4) not null default 0,
    [TipoAlteracao] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_ECF]') is null create table [paf].[TAB_ECF] (
    [Cod] [int] not null identity,
    [DataCadastro] [datetime] null,
    [DataDesativacao] [datetime] null,
    [Descricao] [nvarchar](max) null,
    [CodEmpresas] [int] not null default 0,
    [DataInstalacaoSoftwareBasico] [datetime] null,
    [HoraInstalacaoSoftwareBasico] [time](7) null,
    [NumeroSerie] [nvarchar](max) null,
    [CodECFVersoes] [int] not null default 0,
    [IncideAcrescimoDescontoISS] [bit] not null default 0,
    [MFDAdicional] [bit] null,
    [DataFalhaEnvioArquivoEstoqueFisco] [datetime] null,
    [NumeroECF] [int] not null default 0,
    [TAB_Empresas_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_ECFMarcas]') is null create table [paf].[TAB_ECFMarcas] (
    [Cod] [int] not null identity,
    [Nome] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_ECFModelos]') is null create table [paf].[TAB_ECFModelos] (
    [Cod] [int] not null identity,
    [CodECFMarcas] [int] not null default 0,
    [Nome] [nvarchar](max) null,
    [Tipo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_ECFTiposDocumentos]') is null create table [paf].[TAB_ECFTiposDocumentos] (
    [Cod] [int] not null identity,
    [Descricao] [nvarchar](max) null,
    [UsadoPAFECF] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_ECFVersoes]') is null create table [paf].[TAB_ECFVersoes] (
    [Cod] [int] not null identity,
    [CodECFModelos] [int] not null default 0,
    [Nome] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_EstoqueFisco]') is null create table [paf].[TAB_EstoqueFisco] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [DataReferencia] [datetime] not null,
    [DataEnvioFisco] [datetime] null,
    [NomeArquivoEstoque] [nvarchar](max) null,
    [NumeroRecibo] [nvarchar](max) null,
    [StatusEnvio] [int] not null default 0,
    [ArquivoBlocoXEstoque] [nvarchar](max) null,
    [MensagemRetorno] [nvarchar](max) null,
    [TAB_Empresas_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_Evidencia]') is null create table [paf].[TAB_Evidencia] (
    [Cod] [int] not null identity,
    [DataAlteracao] [datetime] not null,
    [DataCriacao] [datetime] not null,
    [Hash] [nvarchar](max) null,
    [CodChave] [nvarchar](max) null,
    [Tabela] [nvarchar](max) null,
    [TipoRegistro] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_EvidenciaAtributos]') is null create table [paf].[TAB_EvidenciaAtributos] (
    [Cod] [int] not null identity,
    [TipoRegistro] [nvarchar](max) null,
    [Schemas] [nvarchar](max) null,
    [Tabela] [nvarchar](max) null,
    [Atributo] [nvarchar](max) null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_MapaResumo]') is null create table [paf].[TAB_MapaResumo] (
    [Cod] [int] not null identity,
    [CodEmpresas] [int] not null default 0,
    [Ordem] [int] not null default 0,
    [ValorAcrescimos] [decimal](18, 2) null,
    [ValorCancelamentos] [decimal](18, 2) null,
    [ContadorOrdemOperacao] [int] null,
    [NumeroReducaoZ] [int] not null default 0,
    [ContadorReinicioOperacao] [int] null,
    [COOFinal] [int] null,
    [COOInicial] [int] null,
    [DataEmissaoReducaoZ] [datetime] null,
    [HoraEmissaoReducaoZ] [time](7) null,
    [DataMovimentoECF] [datetime] not null,
    [ValorDescontos] [decimal](18, 2) null,
    [DataInsercao] [datetime] null,
    [GTFinal] [decimal](18, 2) null,
    [ValorIsentos] [decimal](18, 2) null,
    [ValorAcrescimosISSQN] [decimal](18, 2) null,
    [ValorCancelamentosISSQN] [decimal](18, 2) null,
    [ValorDescontosISSQN] [decimal](18, 2) null,
    [ValorIsentoISSQN] [decimal](18, 2) null,
    [ValorNaoIncidenciaISSQN] [decimal](18, 2) null,
    [ValorSubstituicaoTributariaISSQN] [decimal](18, 2) null,
    [NumeroMapa] [int] null,
    [ValorNaoIncidencia] [decimal](18, 2) null,
    [ValorOperacoesNaoFiscais] [decimal](18, 2) null,
    [ValorSubstituicaoTributaria] [decimal](18, 2) null,
    [VendaBrutaDia] [decimal](18, 2) null,
    [CodECF] [int] not null default 0,
    [DataEnvioFisco] [datetime] null,
    [ArquivoBlocoXReducaoZ] [nvarchar](max) null,
    [NomeArquivoMapaResumo] [nvarchar](max) null,
    [NumeroRecibo] [nvarchar](max) null,
    [MensagemRetorno] [nvarchar](max) null,
    [StatusEnvio] [int] not null default 0,
    [TAB_Empresas_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_MapaResumoAliquotas]') is null create table [paf].[TAB_MapaResumoAliquotas] (
    [Cod] [int] not null identity,
    [CodMapaResumo] [int] not null default 0,
    [PosicaoAliquotaECF] [int] not null default 0,
    [AliquotaPercentual] [decimal](18, 2) null,
    [ValorVendido] [decimal](18, 2) null,
    [AliquotaICMS] [bit] not null default 0,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_OperacoesNaoFiscais]') is null create table [paf].[TAB_OperacoesNaoFiscais] (
    [Cod] [int] not null identity,
    [CodECF] [int] not null default 0,
    [CodECFTipoDocumento] [int] not null default 0,
    [DataFinalImpressao] [datetime] not null,
    [HoraFinalImpressao] [time](7) not null,
    [ContadorOrdemOperacao] [int] null,
    [ContadorGeralOperacaoNaoFiscal] [int] null,
    [ContadorGeralRelatorioGerencial] [int] null,
    [ContadorComprovanteCreditoDebito] [int] null,
    primary key ([Cod])
);
if object_id(N'[paf].[TAB_OperacoesNaoFiscaisComprovantesPagamentos]') is null create table [paf].[TAB_OperacoesNaoFiscaisComprovantesPagamentos] (
    [Cod] [int] not null identity,
    [CodOperacaoNaoFiscal] [int] not null default 0,
    [Valor] [decimal](9, 2) not null default 0,
    [FormaPagamento] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[qion].[Qion_Local]') is null create table [qion].[Qion_Local] (
    [IdLocal] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [IdnSuframa] [int] null,
    [IdnIPI] [int] null,
    [IdnAtivo] [int] null,
    [IdnRequerDataEntrega] [int] null,
    [IdnRequerNumeroPedidoCliente] [int] null,
    [NumeroMatricula] [nvarchar](max) null,
    [Bairro] [nvarchar](max) null,
    [Cnpj] [nvarchar](max) null,
    [Cep] [nvarchar](max) null,
    [InscricaoEstadual] [nvarchar](max) null,
    [Descricao] [nvarchar](max) null,
    [InscricaoMunicipal] [nvarchar](max) null,
    [Logradouro] [nvarchar](max) null,
    [NumeroLogradouro] [nvarchar](max) null,
    [DocumentoIdentificacao] [nvarchar](max) null,
    [Observacao] [nvarchar](max) null,
    [DataCadastro] [datetime] null,
    [DataUltimaAtualizacao] [datetime] null,
    [DiasLimiteCondPagamento] [decimal](18, 2) null,
    [ValorMinimoPedido] [decimal](18, 2) null,
    [PercentualContrato] [decimal](18, 2) null,
    [IdTipoIdentificacao] [nvarchar](max) null,
    [IdCidade] [nvarchar](max) null,
    [IdUnidadeFederativaFiscal] [nvarchar](max) null,
    [CaixaPostal] [nvarchar](max) null,
    [Complemento] [nvarchar](max) null,
    [IdUsuarioGerador] [nvarchar](max) null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdLocal])
);
if object_id(N'[qion].[Qion_LocalEmail]') is null create table [qion].[Qion_LocalEmail] (
    [IdLocalEmail] [nvarchar](128) not null,
    primary key ([IdLocalEmail])
);
if object_id(N'[qion].[Qion_LocalIdentificacao]') is null create table [qion].[Qion_LocalIdentificacao] (
    [IdLocalIdentificacao] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [IdTipoIdentificacao] [nvarchar](max) null,
    [IdLocal] [nvarchar](max) null,
    [DocumentoIdentificacao] [nvarchar](max) null,
    [DataExpedicao] [datetime] null,
    [DataVencimento] [datetime] null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdLocalIdentificacao])
);
if object_id(N'[qion].[Qion_LocalTelefone]') is null create table [qion].[Qion_LocalTelefone] (
    [IdLocalTelefone] [nvarchar](128) not null,
    primary key ([IdLocalTelefone])
);
if object_id(N'[qion].[Qion_LocalTipoLocal]') is null create table [qion].[Qion_LocalTipoLocal] (
    [IdLocalTipoLocal] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [IdLocal] [nvarchar](max) null,
    [IdTipoLocal] [nvarchar](max) null,
    [IdnAtivo] [int] null,
    [IdnPadrao] [int] null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdLocalTipoLocal])
);
if object_id(N'[qion].[Qion_Parceiro]') is null create table [qion].[Qion_Parceiro] (
    [IdParceiro] [nvarchar](128) not null,
    primary key ([IdParceiro])
);
if object_id(N'[qion].[Qion_ParceiroLocal]') is null create table [qion].[Qion_ParceiroLocal] (
    [IdParceiroLocal] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [IdLocal] [nvarchar](max) null,
    [IdParceiro] [nvarchar](max) null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdParceiroLocal])
);
if object_id(N'[qion].[Qion_Pedido]') is null create table [qion].[Qion_Pedido] (
    [IdPedido] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [NumeroPedido] [nvarchar](max) null,
    [NumeroPedidoCliente] [nvarchar](max) null,
    [NumeroPedidoERP] [nvarchar](max) null,
    [SglOrigemPedido] [nvarchar](max) null,
    [HoraPedido] [nvarchar](max) null,
    [HoraTransmissao] [nvarchar](max) null,
    [HoraFinalizado] [nvarchar](max) null,
    [ObservacaoPedido] [nvarchar](max) null,
    [ObservacaoNotaFiscal] [nvarchar](max) null,
    [ObservacaoCondicao] [nvarchar](max) null,
    [ObservacaoSituacao] [nvarchar](max) null,
    [ObservacaoExpedicao] [nvarchar](max) null,
    [ObservacaoEntrega] [nvarchar](max) null,
    [SglOpcaoCobranca] [nvarchar](max) null,
    [DataSituacao] [datetime] null,
    [DataFaturamento] [datetime] null,
    [DataAtualizacao] [datetime] null,
    [DataTransmissao] [datetime] null,
    [DataPedido] [datetime] null,
    [DataVencimento] [datetime] null,
    [DataFinalizado] [datetime] null,
    [QuantidadeTotal] [decimal](18, 2) null,
    [ValorTotal] [decimal](18, 2) null,
    [ValorDesconto] [decimal](18, 2) null,
    [PercentualDesconto] [decimal](18, 2) null,
    [ValorAcrescimo] [decimal](18, 2) null,
    [PercentualAcrescimo] [decimal](18, 2) null,
    [IdLocalFilialFaturamento] [nvarchar](max) null,
    [IdTabelaPreco] [nvarchar](max) null,
    [IdCondicaoPagamento] [nvarchar](max) null,
    [IdTipoCobranca] [nvarchar](max) null,
    [IdTipoSituacaoPedido] [nvarchar](max) null,
    [IdTipoPedido] [nvarchar](max) null,
    [IdLocalFilialVenda] [nvarchar](max) null,
    [IdLocalFilialRetirada] [nvarchar](max) null,
    [IdLocal] [nvarchar](max) null,
    [IdParceiro] [nvarchar](max) null,
    [IdQionParceiro] [nvarchar](max) null,
    [IdQionLocal] [nvarchar](max) null,
    [IdUsuario] [nvarchar](max) null,
    [IdUsuarioProfissional] [nvarchar](max) null,
    [CodigoERP] [nvarchar](max) null,
    [IdPedidoEntrega] [nvarchar](max) null,
    [DataCotacao] [datetime] null,
    [IdIndexador] [nvarchar](max) null,
    [IdSafra] [nvarchar](max) null,
    [PercRefugioAtendido] [decimal](18, 2) null,
    primary key ([IdPedido])
);
if object_id(N'[qion].[Qion_PedidoEntrega]') is null create table [qion].[Qion_PedidoEntrega] (
    [IdPedidoEntrega] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [IdPedido] [nvarchar](max) null,
    [IdPedidoProduto] [nvarchar](max) null,
    [IdLocalEntrega] [nvarchar](max) null,
    [IdParceiroEntrega] [nvarchar](max) null,
    [IdParceiroOperaLogistico] [nvarchar](max) null,
    [DataEntrega] [datetime] null,
    [DataCarregamento] [datetime] null,
    [SglTipoTransporte] [nvarchar](max) null,
    [IdnEntregaFutura] [int] null,
    [ValorFrete] [decimal](18, 2) null,
    [Observacao] [nvarchar](max) null,
    [Ordem] [int] null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdPedidoEntrega])
);
if object_id(N'[qion].[Qion_PedidoParcela]') is null create table [qion].[Qion_PedidoParcela] (
    [IdPedidoParcela] [nvarchar](128) not null,
    [CodigoERP] [nvarchar](max) null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [Valor] [decimal](18, 6) null,
    [DiasVencimentoParcela] [int] null,
    [Ordem] [int] null,
    [DataHoraAtualizacaoQion] [datetime] not null,
    [DataVencimento] [datetime] not null,
    [IdnGravadoErp] [int] not null default 0,
    [IdCondicaoPagamento] [nvarchar](max) null,
    [IdGrupoProduto] [nvarchar](max) null,
    [IdPedido] [nvarchar](max) null,
    [IdPedidoProduto] [nvarchar](max) null,
    [IdTipoCobranca] [nvarchar](max) null,
    primary key ([IdPedidoParcela])
);
if object_id(N'[qion].[Qion_PedidoProduto]') is null create table [qion].[Qion_PedidoProduto] (
    [IdPedidoProduto] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [IdProduto] [nvarchar](max) null,
    [Quantidade] [decimal](18, 2) null,
    [ValorFrete] [decimal](18, 2) null,
    [ValorDesconto] [decimal](18, 2) null,
    [PercentualDesconto] [decimal](18, 2) null,
    [ValorAcrescimo] [decimal](18, 2) null,
    [PercentualAcrescimo] [decimal](18, 2) null,
    [PrecoCusto] [decimal](18, 2) null,
    [PrecoOriginal] [decimal](18, 2) null,
    [PrecoVenda] [decimal](18, 2) null,
    [PrecoFlex] [decimal](18, 2) null,
    [Observacao] [nvarchar](max) null,
    [ObservacaoExpedicao] [nvarchar](max) null,
    [ObservacaoSituacao] [nvarchar](max) null,
    [DataSituacao] [datetime] null,
    [IdnUtilizouFlex] [int] null,
    [IdEmbalagemComercializada] [nvarchar](max) null,
    [IdTabelaPreco] [nvarchar](max) null,
    [IdCondicaoPagamento] [nvarchar](max) null,
    [IdPedido] [nvarchar](max) null,
    [IdTipoPedido] [nvarchar](max) null,
    [IdTipoSitPedidoProduto] [nvarchar](max) null,
    [IdLocalFilialFaturamento] [nvarchar](max) null,
    [Ordem] [int] null,
    [CodigoERP] [nvarchar](max) null,
    [IdCultura] [nvarchar](max) null,
    [IdOcorrenciaDegenerativa] [nvarchar](max) null,
    [Lote] [nvarchar](max) null,
    primary key ([IdPedidoProduto])
);
if object_id(N'[qion].[Qion_PessoaFisica]') is null create table [qion].[Qion_PessoaFisica] (
    [IdPessoaFisica] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [NumeroDependentes] [int] null,
    [DataAdmissaoTrabalho] [datetime] null,
    [RendaMensal] [decimal](18, 2) null,
    [LocalTrabalho] [nvarchar](max) null,
    [Profissao] [nvarchar](max) null,
    [NomePai] [nvarchar](max) null,
    [NomeMae] [nvarchar](max) null,
    [SglSexo] [nvarchar](max) null,
    [Cpf] [nvarchar](max) null,
    [DiaNascimento] [int] null,
    [MesNascimento] [int] null,
    [AnoNascimento] [int] null,
    [DocumentoIdentificacao] [nvarchar](max) null,
    [IdTipoIdentificacao] [nvarchar](max) null,
    [IdPaisNacionalidade] [nvarchar](max) null,
    [IdEscolaridade] [nvarchar](max) null,
    [IdEstadoCivil] [nvarchar](max) null,
    [IdCidadeNascimento] [nvarchar](max) null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdPessoaFisica])
);
if object_id(N'[qion].[Qion_PessoaJuridica]') is null create table [qion].[Qion_PessoaJuridica] (
    [IdPessoaJuridica] [nvarchar](128) not null,
    [IdnGravadoErp] [int] null,
    [DataHoraAtualizacaoErp] [datetime] null,
    [DataHoraAtualizacaoQion] [datetime] null,
    [NumeroFuncionarios] [int] null,
    [DocumentoIdentificacao] [nvarchar](max) null,
    [IdTipoIdentificacao] [nvarchar](max) null,
    [ObservacaoIntegracao] [nvarchar](max) null,
    [DataFundacao] [datetime] null,
    [CnpjPrincipal] [nvarchar](max) null,
    [ValorFaturamento] [decimal](18, 2) null,
    [ValorCapitalSocial] [decimal](18, 2) null,
    [ValorCapitalSubscrito] [decimal](18, 2) null,
    [ValorCapitalIntegral] [decimal](18, 2) null,
    [CodigoERP] [nvarchar](max) null,
    primary key ([IdPessoaJuridica])
);
if object_id(N'[rastreabilidade].[TAB_InscricoesCampos]') is null create table [rastreabilidade].[TAB_InscricoesCampos] (
    [Cod] [int] not null identity,
    [Area] [decimal](15, 2) null,
    [ProducaoEstimada] [decimal](15, 2) null,
    [CodEmpresas] [int] not null default 0,
    [CodClientes] [int] not null default 0,
    [CodClientesInscricoes] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[rastreabilidade].[TAB_LaudosVisitas]') is null create table [rastreabilidade].[TAB_LaudosVisitas] (
    [Cod] [int] not null identity,
    [Area] [decimal](15, 2) null,
    [ProducaoEstimada] [decimal](15, 2) null,
    [CodInscricoesCampos] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[rastreabilidade].[TAB_LaudosVisitasImagens]') is null create table [rastreabilidade].[TAB_LaudosVisitasImagens] (
    [Cod] [int] not null identity,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [CodLaudosVisitas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[rastreabilidade].[TAB_LaudosVistorias]') is null create table [rastreabilidade].[TAB_LaudosVistorias] (
    [Cod] [int] not null identity,
    [AprovadoHA] [decimal](5, 2) null,
    [CondenadoHA] [decimal](5, 2) null,
    [RevistoriaHA] [decimal](5, 2) null,
    [CodClientesResponsavelTecnico] [int] not null default 0,
    [CodLaudosVistoriasFatoresContaminacao] [int] not null default 0,
    [CodLaudosVisitas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[rastreabilidade].[TAB_LaudosVistoriasFatoresContaminacao]') is null create table [rastreabilidade].[TAB_LaudosVistoriasFatoresContaminacao] (
    [Cod] [int] not null identity,
    primary key ([Cod])
);
if object_id(N'[rastreabilidade].[TAB_VisitasTecnicas]') is null create table [rastreabilidade].[TAB_VisitasTecnicas] (
    [Cod] [int] not null identity,
    [CodLaudosVisitas] [int] not null default 0,
    [TAB_Funcionarios_Cod] [int] null,
    primary key ([Cod])
);
if object_id(N'[rastreabilidade].[TAB_VisitasTecnicasTrajetos]') is null create table [rastreabilidade].[TAB_VisitasTecnicasTrajetos] (
    [Cod] [int] not null identity,
    [Latitude] [decimal](9, 6) null,
    [Longitude] [decimal](9, 6) null,
    [CodVisitasTecnicas] [int] not null default 0,
    primary key ([Cod])
);
if object_id(N'[sellout].[TAB_ProdutosEstoqueClientes]') is null create table [sellout].[TAB_ProdutosEstoqueClientes] (
    [Cod] [int] not null identity,
    [Quantidade] [money] null,
    [CodClientes] [int] not null default 0,
    [CodProdutos] [int] not null default 0,
    [DataCriacao] [datetime] null,
    primary key ([Cod])
);
if object_id(N'[tributacao].[TAB_ClassificacaoTributaria]') is null create table [tributacao].[TAB_ClassificacaoTributaria] (
    [Cod] [int] not null identity,
    [CST] [nvarchar](max) null,
    [CSTDescricao] [nvarchar](max) null,
    [ClassificacaoTributaria] [nvarchar](max) null,
    [ClassificacaoTributariaDescricao] [nvarchar](max) null,
    [PercentualReducao] [decimal](18, 2) not null default 0,
    [DataInicioVigencia] [datetime] null,
    [DataFimVigencia] [datetime] null,
    primary key ([Cod])
);
