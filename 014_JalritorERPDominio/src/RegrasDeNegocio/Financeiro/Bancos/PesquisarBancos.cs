/*
 * Looks up bank rows in TAB_Bancos through one DataBaseEntities context and turns them into view
 * models: MV_Banco for general and payment-intermediary data, MV_BancoConciliacaoBancaria for
 * bank-statement reconciliation settings, and MV_DadosBanco for boleto billing parameters. The
 * reconciliation check chains PesquisarDadosConciliacaoBancaria and RetornaBancoConciliacaoAPI,
 * and turns the latter's business-rule exception into false. PegaDadosBanco works on a row the
 * caller already loaded. For each bank number it picks either the generic Cobranca* columns or
 * that bank's own columns, then forces or adjusts the layout, discount and juros codes before
 * mapping the layout string to a Jalritor.Boleto.Layout value. The context field is the only state
 * the query methods share, and the two mapping methods never touch it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Boleto.Cobranca;
using UtilBoleto = Jalritor.Boleto.Cobranca.UtilBoleto;
using static Jalritor.Integracoes.ConciliacaoBancaria.Enumerados;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos
{
    /// <summary>
    /// Every query in an instance runs against the same context, so rows it returns are tied to
    /// that context's lifetime and tracking.
    /// </summary>
    public class PesquisarBancos
    {

        /// <summary>
        /// Set once in the constructor and never reassigned; used by Pesquisar and
        /// PesquisarDadosConciliacaoBancaria.
        /// </summary>
        private DataBaseEntities _db;
        public PesquisarBancos(DataBaseEntities db)
        {
            // With a caller-supplied context, these lookups share the caller's unit of work.
            // Passing null makes the instance create and hold its own context instead.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Wraps the code in a one-element list and reuses the list overload. When no row has that
        /// Cod, FirstOrDefault yields null, so callers such as RetornaEntidadeBancos must expect a
        /// null result.
        /// </summary>
        public TAB_Bancos Pesquisar(int codBancos)
        {
            return Pesquisar(new List<int> { codBancos }).FirstOrDefault();
        }

        /// <summary>
        /// Contains on the in-memory list becomes a set-membership filter in the query, run in one
        /// round trip. An empty list returns an empty list. Codes with no matching row are simply
        /// absent. Repeating a code in the input does not repeat a row, and the order of the result
        /// does not follow the order of the codes.
        /// </summary>
        public List<TAB_Bancos> Pesquisar(List<int> codBancos)
        {
            return _db.TAB_Bancos.Where(banc => codBancos.Contains(banc.Cod)).ToList();
        }

        /// <summary>
        /// Copies a loaded row into MV_Banco without querying. Nullable columns read with
        /// GetValueOrDefault collapse to their type's default (0 for numbers, false for bool), so a
        /// missing value can't be told apart from a real zero. String columns, including the
        /// intermediary password and URL, are copied as they are and may be null.
        /// </summary>
        public MV_Banco RetornaEntidadeBancos(TAB_Bancos tabBancos)
        {
            // This is the only guard here; pairing it with the single-code Pesquisar turns "code
            // not found" into this business-rule message.
            if (tabBancos == null) throw new RegraDeNegocioException("Banco não informado.");

            // Target and source names differ for the two Nomenclatura fields:
            // IntermediadorContaCedenteNomenclatura reads
            // IntermediadorPagamentoContaCedenteNomenclatura, and
            // IntermediadorNumeroBancoNomenclatura reads
            // IntermediadorPagamentoNumeroBancoNomenclatura.
            return new MV_Banco
            {
                Cod                                      = tabBancos.Cod,
                NumeroBanco                              = tabBancos.NumeroBanco.GetValueOrDefault(),
                Descricao                                = tabBancos.Descricao,
                Agencia                                  = tabBancos.Agencia,
                DigitoAgencia                            = tabBancos.DigitoAgencia,
                Conta                                    = tabBancos.Conta,
                DigitoConta                              = tabBancos.DigitoConta,
                DescricaoCedente                         = tabBancos.DescricaoCedente,
                CNPJCedente                              = tabBancos.CNPJCedente,
                CodigoInstrucaoMovimentoPagamento        = tabBancos.CodigoInstrucaoMovimentoPagamento,
                ConvenioPagamento                        = tabBancos.ConvenioPagamento    ,
                SequenciaArquivoPagamento                = tabBancos.SequenciaArquivoPagamento .GetValueOrDefault(),
                IntermediadorPagamento                   = tabBancos.IntermediadorPagamento.GetValueOrDefault(),
                IntermediadorPagamentoCaixaPostal        = tabBancos.IntermediadorPagamentoCaixaPostal,
                IntermediadorPagamentoSenha              = tabBancos.IntermediadorPagamentoSenha,
                IntermediadorPagamentoUrl                = tabBancos.IntermediadorPagamentoUrl,
                IntermediadorPagamentoUsuario            = tabBancos.IntermediadorPagamentoUsuario,
                IntermediadorPagamentoSequencialCobranca = tabBancos.IntermediadorPagamentoSequencialCobranca.GetValueOrDefault(),
                IntermediadorPagamentoSequencialPagamentos = tabBancos.IntermediadorPagamentoSequencialPagamentos.GetValueOrDefault(),
                IntermediadorContaCedenteNomenclatura    = tabBancos.IntermediadorPagamentoContaCedenteNomenclatura,
                IntermediadorNumeroBancoNomenclatura     = tabBancos.IntermediadorPagamentoNumeroBancoNomenclatura.GetValueOrDefault()
            };
        }

        /// <summary>
        /// The projection runs inside the query, so only these columns are read and no full entity
        /// is tracked. Returns null when no row has the code. A null NumeroBanco becomes 0, which
        /// RetornaBancoConciliacaoAPI rejects. A null AgruparLancamentosPix becomes true, so
        /// grouping is on unless the column explicitly says false.
        /// </summary>
        public MV_BancoConciliacaoBancaria PesquisarDadosConciliacaoBancaria(int codBancos)
        {
            return _db.TAB_Bancos.Where(banc => banc.Cod == codBancos).Select(banc => new MV_BancoConciliacaoBancaria
            {
                NumeroBanco = banc.NumeroBanco ?? 0,
                URLAPIOAuth = banc.URLAPIOAuth,
                URLAPIExtratoBancario = banc.URLAPIExtratoBancario,
                DeveloperApplicationKey = banc.DeveloperApplicationKey,
                Conta = banc.Conta,
                DigitoConta = banc.DigitoConta,
                AgruparLancamentosPix = banc.AgruparLancamentosPix ?? true,
            }).FirstOrDefault();
        }


        /// <summary>
        /// Returns true only when the row exists, DeveloperApplicationKey is not blank, and the
        /// bank number is accepted by RetornaBancoConciliacaoAPI. The query sits outside the try,
        /// so database errors still reach the caller.
        /// </summary>
        public bool VerificaConciliacaoBancariaAPI(int codBancos)
        {
            MV_BancoConciliacaoBancaria conciliacaoBancaria = PesquisarDadosConciliacaoBancaria(codBancos);

            try
            {
                // The && order matters. The null check comes before any member access, and
                // RetornaBancoConciliacaoAPI is only called once a key is present. Because that
                // method either returns the single enum member it handles or throws, the int
                // comparison holds whenever the call returns normally.
                if (conciliacaoBancaria != null && !string.IsNullOrWhiteSpace(conciliacaoBancaria.DeveloperApplicationKey) &&
                    (int)RetornaBancoConciliacaoAPI(conciliacaoBancaria.NumeroBanco) == (int)Banco.Sicoob)
                {
                    return true;
                }
            }
            catch (RegraDeNegocioException) { }

            return false;
        }

        /// <summary>
        /// Maps a numeric bank number to the Banco enum used by the reconciliation integration.
        /// Only the one member listed in the switch is supported. Every other number, including 0
        /// from a null NumeroBanco, throws a business-rule exception instead of returning a
        /// default.
        /// </summary>
        public Banco RetornaBancoConciliacaoAPI(int numeroBanco)
        {
            // The case label casts the enum to int, so the accepted number is whatever value that
            // enum member carries.
            switch (numeroBanco)
            {
                case (int)Banco.Sicoob:
                    return Banco.Sicoob;

                default:
                    throw new RegraDeNegocioException("Banco selecionado não possui integração com api.");
            }
        }

        /// <summary>
        /// Builds the boleto settings for one loaded row; tabBancos must not be null because its
        /// members are read straight away. The work runs in order: fields common to every bank, the
        /// optional generic block, a switch on the bank number, then mapping the layout string to
        /// Jalritor.Boleto.Layout.
        /// </summary>
        public MV_DadosBanco PegaDadosBanco(TAB_Bancos tabBancos)
        {
            // TipoDescontoPadrao starts as Indefinido (no discount), and only the Sicredi 400 and Safra API
            // branches change it. The protest flag, bank fee and nomenclature fields are filled
            // the same way for every bank.
            MV_DadosBanco mv_DadosBanco = new MV_DadosBanco
            {
                TipoDescontoPadrao = UtilBoleto.TiposDesconto.Indefinido,
                EmissaoProtesto = ConversorHelper.Bool(tabBancos.EmissaoProtesto),
                TaxaBanco = ConversorHelper.Decimal(tabBancos.TaxaBanco),
                IntermediadorNumeroBancoNomenclatura = ConversorHelper.Int((object)tabBancos.IntermediadorPagamentoNumeroBancoNomenclatura),
                IntermediadorContaCedenteNomenclatura = tabBancos.IntermediadorPagamentoContaCedenteNomenclatura
            };
            
            // Stays empty unless the generic block or a bank branch sets it. An empty or
            // unrecognised value ends up as CNAB400Sicoob at the final mapping. For example, bank
            // 460 with the generic flag off never sets it, so it gets CNAB400Sicoob.
            string Layout = string.Empty;
            // Read once through ConversorHelper so the switch has a plain int; the branch for 8,
            // 33 and 353 converts the column again by itself.
            int NumeroBanco = ConversorHelper.Int((object)tabBancos.NumeroBanco);
            // Chooses where the values come from. When true, the generic block below fills the
            // fields and every bank branch skips its own columns. The fixed values a branch sets
            // afterwards still override the generic ones.
            var CobrancaUsaCamposGenericos = ConversorHelper.Bool(tabBancos.CobrancaUsaCamposGenericos);

            // Runs before the switch on purpose, so a branch can overwrite what it reads here. For
            // example, bank 745 with the flag on still ends with layout "400" and discount and
            // juros codes 1, whatever CobrancaLayout and the generic codes hold.
            if (CobrancaUsaCamposGenericos)
            {
                Layout = ConversorHelper.String((object)tabBancos.CobrancaLayout);
                mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.CobrancaCodigoDesconto);
                mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.CobrancaDesconto);
                mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.CobrancaCodigoJurosMora);
                mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CobrancaValorJurosMoraDia);
                mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.CobrancaMulta);
                mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.CobrancaCarteira);
                mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.CobrancaSequenciaArquivo);
            }                     

            // A number with no case runs no branch. In that case PadraoJuros is never assigned and
            // the generic values, or the defaults from the initializer, are all that reach the
            // result.
            switch (NumeroBanco)
            {         
                // Layout comes from BBLayout, or from CobrancaLayout when the generic flag is on,
                // so any of the four layout strings is possible here.
                case 1: /*Banco do Brasil*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        Layout = ConversorHelper.String((object)tabBancos.BBLayout);
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.BBCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.BBDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.BBCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BBValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BBMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BBCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BBSequenciaArquivo);
                    }
                  
                    // Only the pair layout "400" with juros code 1 is remapped. For example, "400"
                    // with code 1 gives PadraoJuros 2; "400" with code 2 keeps 2; "240" with code
                    // 1 keeps 1.
                    if (Layout == "400" && mv_DadosBanco.CodigoJuros == 1)
                        mv_DadosBanco.PadraoJuros = 2;
                    else
                        mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                case 748: /*Sicredi*/

                    // The version column follows the same generic-or-specific choice as the other
                    // fields: CobrancaVersaoAPI when the flag is on, SicrediVersaoAPI otherwise.
                    int Versao = CobrancaUsaCamposGenericos ? ConversorHelper.Int((object)tabBancos.CobrancaVersaoAPI) : ConversorHelper.Int((object)tabBancos.SicrediVersaoAPI);

                    // Versions 1 and 2 override any stored layout. For other versions,
                    // SicrediLayout is used when the flag is off, and CobrancaLayout from the
                    // generic block stays in place when it is on.
                    if (Versao == 1)
                        Layout = "API";
                    else if (Versao == 2)
                        Layout = "API_2";
                    else if (!CobrancaUsaCamposGenericos)
                        Layout = ConversorHelper.String((object)tabBancos.SicrediLayout);

                    // Carteira is not read from a bank-specific column in this branch, so with the
                    // flag off it keeps whatever value MV_DadosBanco starts with.
                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.SicrediCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.SicrediDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.SicrediCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SicrediValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.SicrediMulta);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.SicrediSequenciaArquivo);
                    }

                    // In layout 400 with a percentage set, discount code 0 is normalised to 1.
                    // Codes 2 and 3 keep their number and only choose the default type, and any
                    // other code leaves TipoDescontoPadrao as Indefinido. PadraoJuros is then
                    // fixed at 1 regardless of the juros code.
                    if (Layout == "400")
                    {
                        // A percentage above zero takes priority. The anticipation column below is
                        // only looked at when PercentualDesconto is 0 or less.
                        if (mv_DadosBanco.PercentualDesconto > 0)
                        {
                            if (mv_DadosBanco.CodigoDesconto == 0 || mv_DadosBanco.CodigoDesconto == 1)
                            {
                                mv_DadosBanco.CodigoDesconto = 1;
                                mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.PontualidadeValor;
                            }
                            else if (mv_DadosBanco.CodigoDesconto == 2)
                                mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.PontualidadePercentual;
                            else if (mv_DadosBanco.CodigoDesconto == 3)
                                mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.AntecipacaoValorDiaCorrido;
                        }
                        else if (ConversorHelper.Decimal(tabBancos.SicrediDescontoAntecipacao) > 0)
                        {
                            // SicrediDescontoAntecipacao is read even when the generic flag is on.
                            // It is multiplied by 30 and rounded to two places; for example 0.0333
                            // × 30 = 0.999, which rounds to 1.00. The default type becomes
                            // AntecipacaoValorDiaCorrido while CodigoDesconto stays as read.
                            mv_DadosBanco.PercentualDesconto = ConversorHelper.Round(ConversorHelper.Decimal(tabBancos.SicrediDescontoAntecipacao) * 30, 2);
                            mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.AntecipacaoValorDiaCorrido;
                        }
                        mv_DadosBanco.PadraoJuros = 1;
                    }
                    else if (Layout == "API_2")
                    {
                        // Unlike the layout 400 path, this scaling is not rounded, and only code 3
                        // triggers it; for example 0.5 becomes 15. TipoDescontoPadrao stays
                        // Indefinido on this path.
                        if (mv_DadosBanco.CodigoDesconto == 3)
                            mv_DadosBanco.PercentualDesconto = mv_DadosBanco.PercentualDesconto * 30;
                       
                        // Both the API_2 and 400 paths fix PadraoJuros at 1. Any other layout,
                        // including version 1's "API", copies CodigoJuros instead.
                        mv_DadosBanco.PadraoJuros = 1;
                    }
                    else
                        mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Every path in this branch ends with PadraoJuros 2, so the juros code read from
                // the columns never reaches PadraoJuros for this bank.
                case 237: /*Bradesco*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        Layout = ConversorHelper.String((object)tabBancos.BradescoLayout);
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.BradescoCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.BradescoDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.BradescoCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BradescoValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BradescoMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BradescoCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BradescoSequenciaArquivo);
                    }

                    // When TipoComunicacao is API, the layout becomes "API" whatever
                    // BradescoLayout or the generic layout says.
                    if (tabBancos.TipoComunicacao == TipoComunicacao.API)
                        Layout = "API";

                    // The layout check comes after the TipoComunicacao override, so an API row
                    // always takes this first path.
                    if (Layout == "API")
                    {
                        mv_DadosBanco.PadraoJuros = 2;                       
                    }
                    else if (Layout == "400")
                    {
                        // Layout 400 zeroes the discount code whatever value was read from the
                        // columns or the generic block.
                        mv_DadosBanco.CodigoDesconto = 0;
                        mv_DadosBanco.PadraoJuros = 2;
                    }
                    else
                    {
                        mv_DadosBanco.PadraoJuros = 2;
                    }

                    break;

                // No discount-code column is read; the code is fixed at 1 below. CodigoJuros is
                // read but PadraoJuros is fixed at 1, so the juros code only survives in
                // CodigoJuros itself.
                case 104: /*Caixa Economica*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.CaixaDesconto);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CaixaValorJurosMoraDia);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.CaixaCodigoJurosMora);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.CaixaMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.CaixaCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.CaixaSequenciaArquivo);
                    }

                    // Assigned after the generic block, so even a generic CobrancaLayout is
                    // replaced by "240" for this bank.
                    Layout = "240";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PadraoJuros = 1;
                    break;

                // Neither discount nor juros codes are read here; both are forced to 1 below, as
                // are layout "400" and PadraoJuros, even when the generic flag is on.
                case 745: /*Citibank*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.CitiBankDesconto);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CitiBankValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.CitiBankMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.CitiBankCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.CitiBankSequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = 1;
                    break;

                // PadraoJuros is copied before the layout is decided, so it does not depend on
                // TipoComunicacao.
                case 41: /*Banrisul*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.BanrisulCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.BanrisulDesconto);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BanrisulValorJurosMoraDia);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.BanrisulCodigoJurosMora);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BanrisulMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BanrisulCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BanrisulSequenciaArquivo);
                    }
                    
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;

                    // A TipoComunicacao other than these two leaves Layout as it stands: the
                    // generic layout when the flag is on, or empty, and so CNAB400Sicoob, when it
                    // is off.
                    switch (tabBancos.TipoComunicacao)
                    {
                        case TipoComunicacao.ArquivoCNAB:
                            Layout = "240";
                            break;
                        case TipoComunicacao.API:
                            Layout = "API";
                            break;
                    }

                    break;

                // Only the juros value, carteira and file sequence are read. Discount percentage
                // and multa are zeroed even when the generic block supplied them.
                case 707: /*Daycoval*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.DaycovalValorJurosMoraDia);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.DaycovalCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.DaycovalSequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.Multa = 0;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Layout is fixed at "240" after the read; PadraoJuros follows the juros code.
                case 399: /*HSBC*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.HSBCCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.HSBCDesconto);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.HSBCValorJurosMoraDia);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.HSBCCodigoJurosMora);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.HSBCMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.HSBCCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.HSBCSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // "240" is set first as the non-API default. The API check below can only replace
                // it with "API".
                case 341: /*Itau*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.ItauDesconto);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.ItauValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.ItauMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.ItauCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.ItauSequenciaArquivo);
                    }

                    Layout = "240";

                    if (tabBancos.TipoComunicacao == TipoComunicacao.API)
                    {
                        // Under API the discount code comes from ItauCodigoDesconto only when the
                        // generic flag is off; otherwise the generic code is kept. The juros code
                        // is forced to 2 in both cases.
                        if (!CobrancaUsaCamposGenericos) mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.ItauCodigoDesconto);
                        mv_DadosBanco.CodigoJuros = 2;
                        Layout = "API";
                    }
                    else
                    {
                        // Outside API both codes are forced to 1, overriding column or generic
                        // values, so PadraoJuros ends as 1 here.
                        mv_DadosBanco.CodigoDesconto = 1;
                        mv_DadosBanco.CodigoJuros = 1;
                    }
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Same forced values as banks 329, 274, 336 and 218, except that Multa is not
                // zeroed here, so a configured or generic multa is kept.
                case 643: /*Pine*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.PineValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.PineMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.PineCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.PineSequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // CodigoJuros is kept from the column or the generic block. Only the discount
                // settings are forced: code 1 and percentage 0.
                case 604: /*BIB*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BIBValorJurosMoraDia);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.BIBCodigoJurosMora);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BIBMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BIBCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BIBSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // With the flag off, Layout starts from SafraLayout and can then be replaced by
                // "API" below.
                case 422: /*Safra*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        Layout = ConversorHelper.String((object)tabBancos.SafraLayout);
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.SafraCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.SafraDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.SafraCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SafraValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.SafraMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.SafraCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.safraSequenciaArquivo);
                    }

                    if (tabBancos.TipoComunicacao == TipoComunicacao.API)
                    Layout = "API";

                    // Under the API the juros code is forced to 2. Discount codes 1, 2, 3 and 5
                    // choose the default discount type, and any other code, including 0 and 4,
                    // leaves Indefinido.
                    if (Layout == "API")
                    {
                        // Forced regardless of what was read, so PadraoJuros ends as 2 on the API
                        // path.
                        mv_DadosBanco.CodigoJuros = 2;

                        if (mv_DadosBanco.CodigoDesconto == 1)
                            mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.PontualidadeValor;
                        else if (mv_DadosBanco.CodigoDesconto == 2)
                            mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.PontualidadePercentual;
                        else if (mv_DadosBanco.CodigoDesconto == 3)
                            mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.AntecipacaoValorDiaCorrido;
                        else if (mv_DadosBanco.CodigoDesconto == 5)
                            mv_DadosBanco.TipoDescontoPadrao = UtilBoleto.TiposDesconto.PontualidadeValor;
                    }
                    else if (Layout == "400")
                    {
                        // Layout 400 clears the discount code and forces juros code 1.
                        mv_DadosBanco.CodigoDesconto = 0;
                        mv_DadosBanco.CodigoJuros = 1;
                    }
                    else if (mv_DadosBanco.ValorJurosMoraDia > 0 && mv_DadosBanco.CodigoJuros == 0)
                    {
                        // Any other layout, including "240" or an empty string, upgrades juros
                        // code 0 to 1 only when a daily juros value is set. For example,
                        // ValorJurosMoraDia 0.10 with code 0 gives code 1 and PadraoJuros 1.
                        mv_DadosBanco.CodigoJuros = 1;
                    }

                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Three bank numbers share one branch and one set of columns.
                case 8: /*Santander*/
                case 33:
                case 353:

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.SantanderCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.SantanderDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.SantanderCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SantanderValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.SantanderMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.SantanderCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.SantanderSequenciaArquivo);
                    }

                    // Only number 33 can reach the API layout; 8 and 353 always get "240". The
                    // column is converted again here but yields the same value the switch used.
                    if(ConversorHelper.Int((object)tabBancos.NumeroBanco) == 33 && tabBancos.TipoComunicacao == TipoComunicacao.API)
                        Layout = "API";
                    else
                        Layout = "240";
                    
                    // Fixed at 2 whatever juros code was read.
                    mv_DadosBanco.PadraoJuros = 2;
                    break;

                // Two bank numbers share the Unicred columns, with layout fixed at "240".
                case 91:  /*Unicred*/
                case 136:

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.UnicredCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.UnicredDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.UnicredCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.UnicredValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.UnicredMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.UnicredCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.UnicredSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Layout comes from SicoobLayout or CobrancaLayout without a fixed override. A
                // value outside "400", "240", "API" and "API_2" ends as CNAB400Sicoob at the final
                // mapping.
                case 756: /*Sicoob*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        Layout = ConversorHelper.String((object)tabBancos.SicoobLayout);
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.SicoobCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.SicoobDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.SicoobCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SicoobValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.SicoobMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.SicoobCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.SicoobSequenciaArquivo);
                    }

                    // Layout 400 fixes PadraoJuros at 2; other layouts copy the juros code.
                    if (Layout == "400")
                        mv_DadosBanco.PadraoJuros = 2;
                    else
                        mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Codes come from the columns as read; only the layout is forced, to "400".
                case 655: /*Votorantim*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.VotorantimCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.VotorantimDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.VotorantimCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.VotorantimValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.VotorantimMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.VotorantimCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.VotorantimSequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Discount and juros settings are forced as for the other fixed-"400" banks, and
                // Multa from the column or generic block is kept.
                case 329: /*QI Sociedade de Crédito Direto S.A.*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.QIValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.QIMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.QICarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.QISequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Same forced values as bank 329: layout "400", discount code 1 at 0 percent, and
                // juros code 1.
                case 274: /*BMP Money Plus*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BMPValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BMPMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BMPCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BMPSequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Layout fixed at "240"; PadraoJuros follows the juros code.
                case 85: /*Ailos*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.AilosCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.AilosDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.AilosCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.AilosValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.AilosMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.AilosCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.AilosSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Cresol reads all fields, including discount and juros codes, from its own
                // columns when the generic flag is off.
                case 133:/* Cresol Confederação*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.CresolCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.CresolDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.CresolCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CresolValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.CresolMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.CresolCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.CresolSequenciaArquivo);
                    }

                    Layout = "240";

                    // Cresol keeps layout 240 even when TipoComunicacao is API. That value
                    // only changes PadraoJuros to 2.
                    if (tabBancos.TipoComunicacao == TipoComunicacao.API)
                        mv_DadosBanco.PadraoJuros = 2;
                    else
                        mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // The juros value is read from BancoNordesteValorJurosMora, with no "Dia" suffix,
                // unlike most other banks' columns.
                case 4: /*Banco do Nordeste*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.BancoNordesteCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.BancoNordesteDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.BancoNordesteCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BancoNordesteValorJurosMora);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BancoNordesteMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BancoNordesteCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BancoNordesteSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Layout fixed at "240"; PadraoJuros follows the juros code.
                case 246: /*ABC Brasil*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.ABCBrasilCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.ABCBrasilDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.ABCBrasilCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.ABCBrasilValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.ABCBrasilMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.ABCBrasilCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.ABCBrasilSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Same forced values as bank 329 and bank 274.
                case 336: /*C6 Bank*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.C6BankValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.C6BankMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.C6BankCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.C6BankSequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Same forced values as bank 336.
                case 218: /*BS2*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BS2ValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.BS2Multa);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.BS2Carteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.BS2SequenciaArquivo);
                    }

                    Layout = "400";
                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PercentualDesconto = 0;
                    mv_DadosBanco.CodigoJuros = 1;
                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Codes are read from the columns but PadraoJuros is fixed at 2; layout is fixed
                // at "240".
                case 637: /*Sofisa*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.SofisaCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.SofisaDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.SofisaCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SofisaValorJurosMoraDia);
                        mv_DadosBanco.Multa = ConversorHelper.Decimal(tabBancos.SofisaMulta);
                        mv_DadosBanco.Carteira = ConversorHelper.String((object)tabBancos.SofisaCarteira);
                        mv_DadosBanco.SequenciaArquivo = ConversorHelper.Int((object)tabBancos.SofisaSequenciaArquivo);
                    }

                    Layout = "240";
                    mv_DadosBanco.PadraoJuros = 2;
                    break;

                // Neither Layout, Carteira nor SequenciaArquivo is set from this bank's columns.
                // With the flag off, Layout stays empty and maps to CNAB400Sicoob.
                case 97: /*Credisis*/

                    if (!CobrancaUsaCamposGenericos)
                    {
                        mv_DadosBanco.CodigoDesconto = ConversorHelper.Int(tabBancos.CredisisCodigoDesconto);
                        mv_DadosBanco.PercentualDesconto = ConversorHelper.Decimal(tabBancos.CredisisDesconto);
                        mv_DadosBanco.CodigoJuros = ConversorHelper.Int(tabBancos.CredisisCodigoJurosMora);
                        mv_DadosBanco.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CredisisValorJurosMora);
                        mv_DadosBanco.Multa =ConversorHelper.Decimal(tabBancos.CredisisMulta);
                    }

                    mv_DadosBanco.PadraoJuros = mv_DadosBanco.CodigoJuros;
                    break;

                // Only the discount code is set. Layout, PadraoJuros and the rest keep the generic
                // or initial values.
                case 460: /*Bando Semear*/

                    mv_DadosBanco.CodigoDesconto = 1;
                    break;

                // PadraoJuros is fixed at 2 and the discount code at 1; the layout comes only from
                // the generic block.
                case 84: /*Uniprime Norte do Paraná*/

                    mv_DadosBanco.CodigoDesconto = 1;
                    mv_DadosBanco.PadraoJuros = 2;
                    break;
            }

            // The comparisons are exact and case-sensitive, so a stored value such as "api" or "
            // 240" falls to CNAB400Sicoob, as do an empty string and null.
            if (Layout == "400")
                mv_DadosBanco.Layout = Jalritor.Boleto.Layout.CNAB400;
            else if (Layout == "240")
                mv_DadosBanco.Layout = Jalritor.Boleto.Layout.CNAB240;
            else if (Layout == "API")
                mv_DadosBanco.Layout = Jalritor.Boleto.Layout.API;
             else if (Layout == "API_2")
                mv_DadosBanco.Layout = Jalritor.Boleto.Layout.API_2;
            else
                mv_DadosBanco.Layout = Jalritor.Boleto.Layout.CNAB400Sicoob;

            // The caller gets a new MV_DadosBanco on each call; tabBancos itself is only read,
            // never modified.
            return mv_DadosBanco;
        }
    }
}
