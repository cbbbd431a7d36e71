/*
 * Holds one item line of a nota (TAB_Notas): its product, quantities, prices and a long set of tax
 * bases, rates and amounts. Before saving, it validates a few of its text fields. The public
 * Validar stores the validation kind and the data context, runs validation, and then writes an
 * audit entry naming the product and item sequence. Insert and update run the same steps: field
 * adjustment, field checks and duplicate check. Only the field checks add anything, collecting
 * RegraInvalida entries in _inconformidades. The constructor gives every child collection an empty
 * HashSet.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.EFDReinf.Entidade;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;

    using Evvavex.Util;
    using Jalritor.Util;

    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Inherits the validation flow from EntidadeRN, together with the _tipoDeValidacao, _db and
    /// _inconformidades fields and the auditoriaAcao value that Validar reads.
    /// </summary>
    public class TAB_NotasItens : EntidadeRN, Util.UI.IEntidade
    {

        /// <summary>
        /// Sets _tipoDeValidacao and _db first. The validation run that follows uses them, and the
        /// audit entry is created on the same _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            Validar();
            // The audit entry is written after Validar() returns. Its text starts with "Alterou"
            // only when auditoriaAcao is Auditoria.Acao.Alterou, and with "Gravou" for any other
            // action. For example, CodProdutos 42 and ItemSequencia 3 on insert give "Gravou
            // Produto 42 Item 3". A null CodProdutos or ItemSequencia prints as nothing, because
            // Nullable ToString returns "" when there is no value. The entry is tagged
            // "NotasItens" with Cod as the record key.
            new Auditoria(this._db).Gravar(this.auditoriaAcao, string.Format("{0} Produto {1} Item {2}", this.auditoriaAcao == Auditoria.Acao.Alterou ? "Alterou" : "Gravou", this.CodProdutos.ToString(), this.ItemSequencia.ToString()), "NotasItens", this.Cod.ToString());
        }

        /// <summary>
        /// Insert and update share the same steps, so any rule added to ValidarCampos applies to
        /// both operations.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Cancel and delete leave _inconformidades untouched, so neither is ever blocked by these
        /// checks.
        /// </summary>
        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        /// <summary>
        /// No field is adjusted before the checks for this entity.
        /// </summary>
        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // Null, empty or whitespace-only codes are skipped. Otherwise only the character count
            // is tested: "12345" passes, while "1234" or "123456" adds an inconformity.
            if (!string.IsNullOrWhiteSpace(this.CodigoNaturezaRendimento) && !(this.CodigoNaturezaRendimento.Length == 5))
                this._inconformidades.Add(new RegraInvalida("Código da Natureza do Rendimento deve ter 5 números.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasItens>(x => x.CodigoNaturezaRendimento)));
            
            // ValidaCFOP returns a message rather than a flag. Any non-blank result is taken as
            // the error text and attached to CFOP; a blank result means the code was accepted.
            var ValidadorCFOP = ValidacoesHelper.ValidaCFOP(this.CFOP);
            if (!string.IsNullOrWhiteSpace(ValidadorCFOP))
                this._inconformidades.Add(new RegraInvalida(ValidadorCFOP, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasItens>(x => x.CFOP)));

            // Null or blank numbers pass. Up to 15 characters is accepted, and 16 or more adds an
            // inconformity on NumeroDI.
            if (!string.IsNullOrWhiteSpace(NumeroDI))
                if (NumeroDI.Length > 15)
                    this._inconformidades.Add(new RegraInvalida("Número DI inválido. O Número DI pode conter no máximo 15 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasItens>(x => x.NumeroDI)));
        }

        /// <summary>
        /// Item lines carry no uniqueness rule, so this step adds nothing.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
        }

        /// <summary>
        /// Every child collection starts empty instead of null, so code can add to or enumerate
        /// them on a new item without a null check.
        /// </summary>
        public TAB_NotasItens()
        {
            this.TAB_NotasItensEntregas = new HashSet<TAB_NotasItensEntregas>();
            this.TAB_NotasItensLote = new HashSet<TAB_NotasItensLote>();
            this.TAB_NotasItensRateioFreteCTe = new HashSet<TAB_NotasItensRateioFreteCTe>();
            this.TAB_NotasItensRessarcimentoICMSST = new HashSet<TAB_NotasItensRessarcimentoICMSST>();
            // A second collection of the same TAB_NotasItensRessarcimentoICMSST type, kept apart
            // from the one above and given its own empty set.
            this.TAB_NotasItensRessarcimentoICMSST1 = new HashSet<TAB_NotasItensRessarcimentoICMSST>();
            this.TAB_ProdutosVendaCompraFutura = new HashSet<TAB_ProdutosVendaCompraFutura>();
            this.TAB_ProdutosICMSSTRetidoAnteriormente = new HashSet<TAB_ProdutosICMSSTRetidoAnteriormente>();
        }

        /// <summary>
        /// Cod is passed as the record key of the audit entry written by Validar.
        /// </summary>
        public int Cod { get; set; }
        /// <summary>
        /// The nullable Cod* ids hold references to other records; null means none is set.
        /// </summary>
        public int? CodAutorizacaoFaturamentoNewItens { get; set; }
        public int? CodContratosGraos { get; set; }
        public int? CodContratosGraosCPR { get; set; }
        public int? CodContratosGraosFaturar { get; set; }
        public int? CodEquipamentos { get; set; }
        public int? CodNotas { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodNotasItensSubstituicaoTributariaRetidoCompra { get; set; }
        public int? CodPedidos { get; set; }
        public int? ItemPedido { get; set; }
        /// <summary>
        /// CodProdutos is printed in the audit text, where null shows as nothing.
        /// </summary>
        public int? CodProdutos { get; set; }
        public int? CodProdutosKitPai { get; set; }
        /// <summary>
        /// When not blank, this code must be exactly 5 characters, checked in ValidarCampos.
        /// </summary>
        public string CodigoNaturezaRendimento { get; set; }
        /// <summary>
        /// Tax rates are nullable decimals, so "not set" (null) stays distinct from a zero rate.
        /// </summary>
        public decimal? AliqCofins { get; set; }
        public decimal? AliqCofinsImportacaoCredito { get; set; }
        public decimal? AliqIRRF { get; set; }
        public decimal? AliqISSQN { get; set; }
        public decimal? AliqPis { get; set; }
        public decimal? AliquotaCofinsRetencao { get; set; }
        public decimal? AliquotaDifal { get; set; }
        public decimal? AliquotaFCP { get; set; }
        public decimal? AliquotaFCPICMS { get; set; }
        public decimal? AliquotaFCPST { get; set; }
        public decimal? AliquotaICMDiferido { get; set; }
        public decimal? AliquotaPisRetencao { get; set; }
        public decimal? AliquotaTotalTributosEstadual { get; set; }
        public decimal? AliquotaTotalTributosFederal { get; set; }
        public decimal? AliquotaTotalTributosMunicipal { get; set; }
        public string ART { get; set; }
        public decimal? BaseCalculoCofins { get; set; }
        public string BaseCalculoCreditoPisCofins { get; set; }
        public decimal? BaseCalculoFCP { get; set; }
        public decimal? BaseCalculoFCPICMS { get; set; }
        public decimal? BaseCalculoFCPST { get; set; }
        public decimal? BaseCalculoFCPSTRetidoCompra { get; set; }
        public decimal? BaseCalculoICMSubstituicao { get; set; }
        public decimal? BaseCalculoICMSubstituicaoRetidoCompra { get; set; }
        public decimal? BaseCalculoIPI { get; set; }
        public decimal? BaseCalculoISSQN { get; set; }
        public decimal? BaseCalculoISSQNRetido { get; set; }
        public decimal? BaseCalculoPis { get; set; }
        public decimal? BaseCalculoINSS { get; set; }
        /// <summary>
        /// On insert and update this text is checked by ValidacoesHelper.ValidaCFOP, whose returned
        /// message becomes the inconformity.
        /// </summary>
        public string CFOP { get; set; }
        public int? CodAgendamentoEntregaTipos { get; set; }
        public int? CodClientesPrecosEspecifico { get; set; }
        public int? CodCulturasTiposGrao { get; set; }
        public int? CodCulturas { get; set; }
        public int? CodCulturasReceituario { get; set; }
        public int? CodEmbalagens { get; set; }
        public string CodigoBeneficioFiscal { get; set; }
        public string CodigoContribuicaoSocial { get; set; }
        /// <summary>
        /// Held as a byte code, not as a bool or a string.
        /// </summary>
        public byte? CodigoMotivoDesoneracaoICMS { get; set; }
        public string CodigoFabricante { get; set; }
        public int? CodNotaOrigem { get; set; }
        public int? CodNotasItensOrigem { get; set; }
        public int? CodOrdensServicosNew { get; set; }
        public int? CodPedidosItensDevolucao { get; set; }
        public int? CodPostosBombasBicos { get; set; }
        public int? CodPostosTanques { get; set; }
        public int? CodPrescritor { get; set; }
        public int? CodPreVendaItens { get; set; }
        public int? CodProdutosOrigem { get; set; }
        public int? CodProdutosPrecos { get; set; }
        public int? CodProdutosPrecosTipos { get; set; }
        public int? CodReceitaDiagnosticos { get; set; }
        public int? CodRegrasICMS { get; set; }
        public int? CodRegrasICMSInformada { get; set; }
        public int? CodRegrasPisCofins { get; set; }
        public int? CodRegrasPromocoes { get; set; }
        public int? CodRegrasPromocoesItemSemSaldo { get; set; }
        public int? CodSementesLotes { get; set; }
        public int? CodSementesTratamentos { get; set; }
        public string CodTipoCreditoPisCofins { get; set; }
        /// <summary>
        /// Tax situation codes such as CSOSN and the CST fields are kept as strings.
        /// </summary>
        public string CSOSN { get; set; }
        public string CSTCofins { get; set; }
        public string CSTCofinsSaida { get; set; }
        public string CSTIPI { get; set; }
        public string CSTPis { get; set; }
        public string CSTPisSaida { get; set; }
        public decimal? CustoBaseAVista { get; set; }
        public decimal? CustoReal { get; set; }
        public decimal? CustoTabela { get; set; }
        public DateTime? DataDesembaraco { get; set; }
        public DateTime? DataDI { get; set; }
        public DateTime? DataPrescricao { get; set; }
        public bool? DesconsiderarIcmsDesoneradoTotalNF { get; set; }
        public string DescricaoProduto { get; set; }
        public bool? EmitidaDevolucao { get; set; }
        public int? FormaIntermediacao { get; set; }
        /// <summary>
        /// ItemSequencia is printed in the audit text next to the product id; null shows as
        /// nothing.
        /// </summary>
        public int? ItemSequencia { get; set; }
        public string LocalDesembaraco { get; set; }
        public string Lote { get; set; }
        public decimal? MVA { get; set; }
        /// <summary>
        /// A nullable byte rather than a bool, like Servico and TipoReceituario further down.
        /// </summary>
        public byte? NaoDescontarRoyalties { get; set; }
        public bool? NaoValidarRegraPromocao { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public int? NumeroAplicacoes { get; set; }
        /// <summary>
        /// When not blank, limited to 15 characters by ValidarCampos.
        /// </summary>
        public string NumeroDI { get; set; }
        public string NumeroDrawback { get; set; }
        public string NumeroRegistroExportacao { get; set; }
        public string NumeroSerie { get; set; }
        public int? NumeroAdicao { get; set; }
        public int? NumeroSequencialAdicao { get; set; }
        public string ObservacoesNF { get; set; }
        public decimal? OutrosValoresAdicionaisCompra { get; set; }
        public decimal? OutrosValoresComerciaisCompra { get; set; }
        public decimal? PercentualAliquotaFCPSTRetidoCompra { get; set; }
        /// <summary>
        /// Unlike the other Percentual* fields, this rate is held as a string.
        /// </summary>
        public string PercentualAliquotaICM { get; set; }
        public decimal? PercentualAliquotaICMEfetivo { get; set; }
        public decimal? PercentualAliquotaICMSSN { get; set; }
        public decimal? PercentualAliquotaIPI { get; set; }
        public decimal? PercentualAliquotaSubstituicaoTributariaRetidoCompra { get; set; }
        public decimal? PercentualComissaoVendedor { get; set; }
        public decimal? PercentualComissaoGerente { get; set; }
        public decimal? PercentualComissaoVendedorAuxiliar { get; set; }
        public decimal? PercentualDesconto { get; set; }
        public decimal? PercentualDescontoFinanceiro { get; set; }
        public decimal? PercentualFinanceiro { get; set; }
        public decimal? PercentualSubstituicaoTributaria { get; set; }
        public bool? PrecoMinimoLiberado { get; set; }
        public decimal? PrecoPautaICMSST { get; set; }
        public decimal? PrecoTabela { get; set; }
        public decimal? PrecoTabelaFlex { get; set; }
        public decimal? PrecoVendaBaseAVista { get; set; }
        public decimal? QuantidadeBruta { get; set; }
        /// <summary>
        /// The only quantity that is not nullable, so a new item starts at 0.
        /// </summary>
        public decimal QuantidadeLiquida { get; set; }
        public decimal? QuantidadeLiquidaTributavel { get; set; }
        public string Receituario { get; set; }
        public int? Safra { get; set; }
        public byte? Servico { get; set; }
        public string SituacaoTributaria { get; set; }
        public string ST { get; set; }
        public byte? TipoReceituario { get; set; }
        public int? TipoReducaoICM { get; set; }
        public int? Topo { get; set; }
        public string UFDesembaraco { get; set; }
        public decimal? ValorAbatimento { get; set; }
        public decimal? ValorAcrescimo { get; set; }
        public decimal? ValorBase { get; set; }
        public decimal? ValorBaseICMEfetivo { get; set; }
        public decimal? ValorBaseICMSDesonerado { get; set; }
        public decimal? ValorCDO { get; set; }
        public decimal? ValorCOFINS { get; set; }
        public decimal? ValorCofinsImportacaoCredito { get; set; }
        public decimal? ValorCofinsRetencao { get; set; }
        public decimal? ValorCSLL { get; set; }
        public decimal? ValorCusto { get; set; }
        public decimal? ValorCustoMedio { get; set; }
        public decimal? ValorDesconto { get; set; }
        public decimal? ValorDescontoProcessoImportacao { get; set; }
        public decimal? ValorDescontoUnitario { get; set; }
        public decimal? ValorDespesas { get; set; }
        public decimal? ValorDespesasImportacao { get; set; }
        public decimal? ValorDiferencialAliquota { get; set; }
        public decimal? ValorDiferencialAliquotaCompra { get; set; }
        public decimal? ValorDiferencialAliquotaUFDestino { get; set; }
        public decimal? ValorDiferencialAliquotaUFOrigem { get; set; }
        public decimal? ValorFCP { get; set; }
        public decimal? ValorFCPICMS { get; set; }
        public decimal? ValorFCPST { get; set; }
        public decimal? ValorFCPSTRetidoCompra { get; set; }
        public decimal? ValorFETHAB { get; set; }
        public decimal? ValorFrete { get; set; }
        public decimal? ValorFreteEmbutidoTabelaPreco { get; set; }
        public decimal? ValorGuiaSTCompra { get; set; }
        public decimal? ValorGuiaFCPSTCompra { get; set; }
        public decimal? ValorICM { get; set; }
        public decimal? ValorICMDiferido { get; set; }
        public decimal? ValorICMEfetivo { get; set; }
        public decimal? ValorICMOperacao { get; set; }
        public decimal? ValorICMSDesonerado { get; set; }
        public decimal? ValorICMSRetidoCompra { get; set; }
        public decimal? ValorICMSSN { get; set; }
        public decimal? ValorII { get; set; }
        public decimal? ValorIMAFIR { get; set; }
        public decimal? ValorINSS { get; set; }
        public decimal? ValorIPI { get; set; }
        public decimal? ValorIRRF { get; set; }
        public decimal? BaseCalculoIRRF { get; set; }
        public decimal? ValorIsentoICM { get; set; }
        public decimal? ValorISSQN { get; set; }
        public decimal? ValorOutrasDeducoesNFSE { get; set; }
        public decimal? ValorOutrasICM { get; set; }
        public decimal? ValorPIS { get; set; }
        public decimal? ValorPisRetencao { get; set; }
        public decimal? ValorRetISSQN { get; set; }
        public decimal? ValorSubstituicaoTributaria { get; set; }
        public decimal? ValorSubstituicaoTributariaRetidoCompra { get; set; }
        public decimal? ValorTotal { get; set; }
        public decimal? ValorTotalDescontoComissao { get; set; }
        public decimal? ValorTotalDescontoFinanceiro { get; set; }
        public decimal? ValorTotalTributosEstadual { get; set; }
        public decimal? ValorTotalTributosFederal { get; set; }
        public decimal? ValorTotalTributosMunicipal { get; set; }
        public decimal? ValorUnitario { get; set; }
        public decimal? ValorUnitarioOriginal { get; set; }
        public decimal? ValorUnitarioTributavel { get; set; }
        public int? ViaTransporte { get; set; }
        public decimal? ValorFlex { get; set; }
        public string CodigoTributacaoECF { get; set; }
        public decimal? ValorFUNDERSUL { get; set; }
        public decimal? ValorFUNDEMS { get; set; }
        public decimal? PercentualDescontoRegraPromocao { get; set; }
        public decimal? ValorDescontoUnitarioRegraPromocao { get; set; }
        public decimal? ValorSeguro { get; set; }
        public int? CodComexProcessos { get; set; }
        public int? CodComexProcessosProdutos { get; set; }
        public decimal? ValorComercial { get; set; }
        public decimal? ValorMedioComercial { get; set; }
        public decimal? ValorBaseCalculoII { get; set; }
        public decimal? ValorDespesaAduaneira { get; set; }
        public decimal? ValorAFRMM { get; set; }
        public decimal? ValorIAGRO { get; set; }
        public decimal? ValorFUNDEINFRA { get; set; }
        public int? CodNaturezaOperacaoBonificacaoPedido { get; set; }
        public string NrDarIndea { get; set; }
        public string NrDarFase { get; set; }
        public string CodigoCreditoPresumido { get; set; }
        public decimal? PercentualCreditoPresumido { get; set; }
        public string CodigoBeneficioFiscalReducaoBaseCalculo { get; set; }
        public bool? DevolucaoNotaOrigem { get; set; }

        /// <summary>
        /// Reference properties for related rows, sitting next to Cod* ids of the same names such
        /// as CodNotas, CodProdutos and CodRegrasICMS.
        /// </summary>
        public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
        public virtual TAB_ComexProcessosProdutos TAB_ComexProcessosProdutos { get; set; }
        public virtual TAB_Notas TAB_Notas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }
        public virtual TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }
        public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes { get; set; }
        public virtual agrotoxico_TAB_Equipamentos agrotoxico_TAB_Equipamentos { get; set; }
        /// <summary>
        /// Child collections, each filled with an empty HashSet by the constructor so they are
        /// never null on a new item.
        /// </summary>
        public virtual ICollection<TAB_NotasItensEntregas> TAB_NotasItensEntregas { get; set; }
        public virtual ICollection<TAB_NotasItensLote> TAB_NotasItensLote { get; set; }
        public virtual ICollection<TAB_NotasItensRateioFreteCTe> TAB_NotasItensRateioFreteCTe { get; set; }
        public virtual ICollection<TAB_NotasItensRessarcimentoICMSST> TAB_NotasItensRessarcimentoICMSST { get; set; }
        public virtual ICollection<TAB_NotasItensRessarcimentoICMSST> TAB_NotasItensRessarcimentoICMSST1 { get; set; }
        public virtual ICollection<TAB_ProdutosVendaCompraFutura> TAB_ProdutosVendaCompraFutura { get; set; }
        public virtual ICollection<TAB_ProdutosICMSSTRetidoAnteriormente> TAB_ProdutosICMSSTRetidoAnteriormente { get; set; }
    }
}
