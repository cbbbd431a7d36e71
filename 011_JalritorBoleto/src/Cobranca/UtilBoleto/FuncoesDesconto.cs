/*
 * Works out which discount type a boleto uses for a given bank and layout, then fills in the
 * discount amounts and a printable message. CalculaDesconto first calls GeraListaTiposDesconto,
 * which filters a hardcoded table into the listaTiposDesconto field. That field is then read by
 * RetornaTipoDesconto and by CalculaDesconto, so the list has to be built first on every call.
 * RetornaTipoDesconto picks the type from the amounts the caller supplied, and it may set some of
 * them to zero on the caller's own parameters object. A switch on the chosen type then builds the
 * returned RetornoCalculaDesconto.
 */
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    public class FuncoesDesconto
    {
        /// <summary>
        /// Filtered rows for the current bank and layout. The field is replaced on each
        /// CalculaDesconto call, so one instance holds only the state of its latest call.
        /// </summary>
        List<ParametrosTiposDesconto> listaTiposDesconto;

        /// <summary>
        /// When no discount type applies, the result comes back with code 0, all amounts 0 and a
        /// null message.
        /// </summary>
        public RetornoCalculaDesconto CalculaDesconto(ParametrosCalculaDesconto parametros)
        {
            RetornoCalculaDesconto r = new RetornoCalculaDesconto();
            // Must run before RetornaTipoDesconto, because that method queries the list built
            // here.
            GeraListaTiposDesconto(parametros);

            TiposDesconto tipoDescontoBanco = RetornaTipoDesconto(parametros);

            // Indefinido is reached when every amount is zero. It is also reached when the
            // fallback lookup by the bank's code lands on a code-0 Indefinido row.
            if (tipoDescontoBanco == TiposDesconto.Indefinido)
                return r;

            // The code written out is the table's code for the chosen type in this bank and
            // layout. For example, Banco do Brasil with CNAB_400 and PontualidadePercentual gives
            // 2.
            r.CodigoDesconto = listaTiposDesconto.Where(x => x.TipoDesconto == tipoDescontoBanco).Select(x => x.CodigoDesconto).FirstOrDefault();

            switch (tipoDescontoBanco)
            {
                case TiposDesconto.PontualidadeValor:
                    // An explicit value wins. Otherwise DescontoBanco is read as a percentage of
                    // the boleto amount, so ValorBoleto 250.00 with DescontoBanco 2 gives
                    // 250*2/100 = 5.00.
                    if (parametros.DescontoPontualidadeValor > 0)
                        r.DescontoPontualidadeValor = parametros.DescontoPontualidadeValor;
                    else if (parametros.DescontoBanco > 0)
                        r.DescontoPontualidadeValor = (Math.Round(parametros.ValorBoleto * parametros.DescontoBanco / 100, 2));
                    // When neither source is positive, no message is set and MensagemDesconto
                    // stays null. ToString("0.00") uses the current culture's decimal separator.
                    if (r.DescontoPontualidadeValor > 0)
                        r.MensagemDesconto = "Desconto de R$ " + r.DescontoPontualidadeValor.ToString("0.00") + " até a data de vencimento.";
                    break;
                case TiposDesconto.PontualidadePercentual:
                    // Here DescontoBanco is copied as the percentage itself rather than converted
                    // into an amount.
                    if (parametros.DescontoPontualidadePercentual > 0)
                        r.DescontoPontualidadePercentual = parametros.DescontoPontualidadePercentual;
                    else if (parametros.DescontoBanco > 0)
                        r.DescontoPontualidadePercentual = parametros.DescontoBanco;
                    if (r.DescontoPontualidadePercentual > 0)
                        r.MensagemDesconto = "Desconto de " + r.DescontoPontualidadePercentual.ToString("0.00") + "% até a data de vencimento.";
                    break;
                case TiposDesconto.AntecipacaoValorDiaCorrido:
                    // Amounts that are zero or negative fall through to DescontoBanco; if that is
                    // also not positive, DescontoAntecipacao stays 0.
                    if (parametros.DescontoAntecipacao > 0)
                        r.DescontoAntecipacao = parametros.DescontoAntecipacao;
                    else if (parametros.DescontoBanco > 0)
                        r.DescontoAntecipacao = parametros.DescontoBanco;
                    // The rate is spread over 30 days and rounded to cents. ValorBoleto 300.00 at
                    // 3 gives 300*3/100/30 = 0.30 per day, while 100.00 at 1 gives 0.0333, which
                    // rounds to 0.03.
                    decimal vlDescontoDia = Math.Round(parametros.ValorBoleto * r.DescontoAntecipacao / 100 / 30, 2);
                    // If the daily amount rounds to 0.00, the message is set to an empty string
                    // rather than left null.
                    if (vlDescontoDia > 0)
                        r.MensagemDesconto = "Desconto antecipação de R$ " + vlDescontoDia.ToString("0.00") + " por dia corrido.";
                    else
                        r.MensagemDesconto = "";
                    break;
                case TiposDesconto.AntecipacaoValorDiaUtil:
                    if (parametros.DescontoAntecipacao > 0)
                        r.DescontoAntecipacao = parametros.DescontoAntecipacao;
                    else if (parametros.DescontoBanco > 0)
                        r.DescontoAntecipacao = parametros.DescontoBanco;
                    // Unlike the calendar-day case, nothing is rounded here and there is no zero
                    // check. ToString("0.00") rounds only for display, and a message is produced
                    // even when the amount is 0.00.
                    r.MensagemDesconto = "Desconto antecipação de R$ " + (parametros.ValorBoleto * r.DescontoAntecipacao / 100 / 30).ToString("0.00") + " por dia útil.";
                    break;
                case TiposDesconto.AntecipacaoPercentualDia:
                    if (parametros.DescontoAntecipacao > 0)
                        r.DescontoAntecipacao = parametros.DescontoAntecipacao;
                    else if (parametros.DescontoBanco > 0)
                        r.DescontoAntecipacao = parametros.DescontoBanco;
                    // This gives a daily percentage rather than an amount, so DescontoAntecipacao
                    // 3 produces "0.10% a.d." (or "0,10" under a comma-decimal culture).
                    r.MensagemDesconto = "Desconto antecipação de " + (r.DescontoAntecipacao / 30).ToString("0.00") + "% a.d.";
                    break;
            }

            return r;
        }

        /// <summary>
        /// Chooses the type in this priority order: pontualidade percentual, then pontualidade
        /// valor, then antecipação, and finally the caller's TipoDescontoPadrao. If the bank's list
        /// lacks the chosen type, the method zeroes that amount on the caller's object and falls
        /// back to looking up CodigoDescontoBanco.
        /// </summary>
        TiposDesconto RetornaTipoDesconto(ParametrosCalculaDesconto parametros)
        {
            TiposDesconto tipoDescontoBanco;

            // Only the four amounts are checked; ValorBoleto and the codes play no part here.
            // Negative amounts pass this check but fail every ">0" branch below, which leaves
            // TipoDescontoPadrao as the result.
            if (parametros.DescontoPontualidadePercentual == 0 && parametros.DescontoPontualidadeValor == 0 && parametros.DescontoAntecipacao == 0 && parametros.DescontoBanco == 0)
            {
                return TiposDesconto.Indefinido;
            }
            else
            {
                // This starting value survives when only DescontoBanco is positive, since none of
                // the branches below then run.
                tipoDescontoBanco = parametros.TipoDescontoPadrao;

                if (parametros.DescontoPontualidadePercentual > 0)
                {
                    tipoDescontoBanco = TiposDesconto.PontualidadePercentual;
                    // The percentage type counts as available only if a row for it exists in the
                    // filtered list for this bank and layout.
                    if (!listaTiposDesconto.Where(x => x.TipoDesconto == tipoDescontoBanco).Any())
                    {
                        tipoDescontoBanco = TiposDesconto.Indefinido;
                        // This changes the object the caller passed in, so after the call it no
                        // longer reports the percentage. The code lookup at the end then decides
                        // the type.
                        parametros.DescontoPontualidadePercentual = 0;
                    }
                }
                else if (parametros.DescontoPontualidadeValor > 0)
                {
                    tipoDescontoBanco = TiposDesconto.PontualidadeValor;
                    if (!listaTiposDesconto.Where(x => x.TipoDesconto == tipoDescontoBanco).Any())
                    {
                        tipoDescontoBanco = TiposDesconto.Indefinido;
                        parametros.DescontoPontualidadeValor = 0;
                    }
                }
                else if (parametros.DescontoAntecipacao > 0)
                {
                    // The three antecipação types that CodigoDescontoBanco may select directly.
                    List<TiposDesconto> listaDescontoAntecipacao = new List<TiposDesconto>();
                    listaDescontoAntecipacao.Add(TiposDesconto.AntecipacaoPercentualDia);
                    listaDescontoAntecipacao.Add(TiposDesconto.AntecipacaoValorDiaCorrido);
                    listaDescontoAntecipacao.Add(TiposDesconto.AntecipacaoValorDiaUtil);
                    // If the caller's bank code names one of this bank's antecipação rows, that
                    // exact type is used. For example, Caixa with API and code 4 selects
                    // AntecipacaoValorDiaUtil.
                    if (listaTiposDesconto.Where(x => x.CodigoDesconto == parametros.CodigoDescontoBanco && listaDescontoAntecipacao.Contains(x.TipoDesconto)).Any())
                    {
                        // Within each bank and layout group of the table the codes are distinct,
                        // so filtering by code alone returns the row matched just above.
                        tipoDescontoBanco = listaTiposDesconto.Where(x => x.CodigoDesconto == parametros.CodigoDescontoBanco).Select(x => x.TipoDesconto).FirstOrDefault();
                    }
                    else
                    {
                        // With no matching code, calendar-day antecipação is the default. Banco do
                        // Nordeste with CNAB_240 lists only code 5, so any other code ends in
                        // Indefinido and a zeroed DescontoAntecipacao.
                        tipoDescontoBanco = TiposDesconto.AntecipacaoValorDiaCorrido;
                        if (!listaTiposDesconto.Where(x => x.TipoDesconto == tipoDescontoBanco).Any())
                        {
                            tipoDescontoBanco = TiposDesconto.Indefinido;
                            parametros.DescontoAntecipacao = 0;
                        }
                    }
                }

                // Last resort, which also covers the case where only DescontoBanco was set and
                // TipoDescontoPadrao is Indefinido. If no row carries the caller's code,
                // FirstOrDefault returns the enum's zero value.
                if (tipoDescontoBanco == TiposDesconto.Indefinido)
                    tipoDescontoBanco = listaTiposDesconto.Where(x => x.CodigoDesconto == parametros.CodigoDescontoBanco).Select(x => x.TipoDesconto).FirstOrDefault();

                return tipoDescontoBanco;
            }
        }

        /// <summary>
        /// The bank and layout must both match. Generic rows are used only when no row exists for
        /// that pair, so Bradesco with CNAB_240 gets the generic codes 1 to 5. Bradesco with
        /// CNAB_400 keeps its single code-0 Indefinido row, so no positive amount there can match a
        /// type directly.
        /// </summary>
        void GeraListaTiposDesconto(ParametrosCalculaDesconto parametros)
        {
            listaTiposDesconto = ListaParametrosTiposDesconto().Where(lista => lista.CodigoBanco == parametros.CodigoBanco && lista.Layout == parametros.Layout).ToList();

            if (listaTiposDesconto == null || listaTiposDesconto.Count == 0)
                listaTiposDesconto = ListaParametrosTiposDesconto().Where(lista => lista.CodigoBanco == 0 && lista.Layout == Layout.Indefinido).ToList();
        }

        /// <summary>
        /// Rebuilds the whole table on each call; GeraListaTiposDesconto may call it twice. Each
        /// row links a bank and a layout to a bank code and a discount type, and that code is what
        /// CalculaDesconto returns as CodigoDesconto.
        /// </summary>
        List<ParametrosTiposDesconto> ListaParametrosTiposDesconto()
        {
            List<ParametrosTiposDesconto> r = new List<ParametrosTiposDesconto>();

            //Banco do Brasil
            BancoHelper.NumeroBanco bancoBrasil = BancoHelper.NumeroBanco.BCODOBRASIL;
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.CNAB_400, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.CNAB_400, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.CNAB_400, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.API, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.API, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.API, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.API_2, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.API_2, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(bancoBrasil, Layout.API_2, 3, TiposDesconto.AntecipacaoValorDiaCorrido));

            //Banco Santander
            BancoHelper.NumeroBanco bancoSantander = BancoHelper.NumeroBanco.BCONTANDERBRASIL;
            // A code-0 Indefinido row marks a bank and layout pair as present in the table. It
            // keeps that pair from falling back to the generic rows, even though no discount type
            // can be matched for it.
            r.Add(new ParametrosTiposDesconto(bancoSantander, Layout.CNAB_400, 0, TiposDesconto.Indefinido));
            r.Add(new ParametrosTiposDesconto(bancoSantander, Layout.API, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoSantander, Layout.API, 2, TiposDesconto.PontualidadePercentual));

            //Caixa Econômica
            BancoHelper.NumeroBanco bancoCaixaEconomica = BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL;
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.API, 0, TiposDesconto.Indefinido));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.API, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.API, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.API, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.API, 4, TiposDesconto.AntecipacaoValorDiaUtil));
            r.Add(new ParametrosTiposDesconto(bancoCaixaEconomica, Layout.API, 5, TiposDesconto.AntecipacaoPercentualDia));

            //Banestes
            BancoHelper.NumeroBanco banestes = BancoHelper.NumeroBanco.BCOBANESTES;
            r.Add(new ParametrosTiposDesconto(banestes, Layout.CNAB_400, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(banestes, Layout.CNAB_400, 2, TiposDesconto.PontualidadePercentual));

            //Brado
            BancoHelper.NumeroBanco brado = BancoHelper.NumeroBanco.Nossa_Caixa_Nosso_Banco;
            r.Add(new ParametrosTiposDesconto(brado, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(brado, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(brado, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));

            //BRB
            BancoHelper.NumeroBanco brb = BancoHelper.NumeroBanco.BRBBCODEBRASILIA;
            r.Add(new ParametrosTiposDesconto(brb, Layout.CNAB_400, 0, TiposDesconto.Indefinido));
            //Bradesco
            BancoHelper.NumeroBanco bradesco = BancoHelper.NumeroBanco.BCOBRADESCO;
            r.Add(new ParametrosTiposDesconto(bradesco, Layout.CNAB_400, 0, TiposDesconto.Indefinido));

            //Banco do Nordeste
            BancoHelper.NumeroBanco bancoNordeste = BancoHelper.NumeroBanco.BCODONORDESTEDOBRASIL;
            r.Add(new ParametrosTiposDesconto(bancoNordeste, Layout.CNAB_240, 5, TiposDesconto.AntecipacaoPercentualDia));

            //Itau
            BancoHelper.NumeroBanco itau = BancoHelper.NumeroBanco.ITAUUNIBANCO;
            r.Add(new ParametrosTiposDesconto(itau, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(itau, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(itau, Layout.API, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(itau, Layout.API, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(itau, Layout.API, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(itau, Layout.API, 4, TiposDesconto.AntecipacaoValorDiaUtil));
            r.Add(new ParametrosTiposDesconto(itau, Layout.API, 5, TiposDesconto.AntecipacaoPercentualDia));

            //MinasCaixa
            BancoHelper.NumeroBanco minasCaixa = BancoHelper.NumeroBanco.MinasCaixa;
            r.Add(new ParametrosTiposDesconto(minasCaixa, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(minasCaixa, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(minasCaixa, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));

            //Real
            BancoHelper.NumeroBanco real = BancoHelper.NumeroBanco.Banco_Real_S_A;
            r.Add(new ParametrosTiposDesconto(real, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(real, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(real, Layout.API, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(real, Layout.API, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(real, Layout.API, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(real, Layout.API, 5, TiposDesconto.AntecipacaoPercentualDia));
            r.Add(new ParametrosTiposDesconto(real, Layout.CNAB_400, 0, TiposDesconto.Indefinido));

            //Santander SR
            BancoHelper.NumeroBanco santanderSR = BancoHelper.NumeroBanco.Sa_238;
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.API, 1, TiposDesconto.PontualidadeValor));
            // Here code 2 means calendar-day antecipação, not a percentage. The same code stands
            // for different types across banks, so codes must always be looked up and never
            // assumed.
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.API, 2, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.API, 3, TiposDesconto.AntecipacaoValorDiaUtil));
            // The variable is reused for other bank numbers, so these rows belong to Sa_239 and
            // the next group to BANCOOB.
            santanderSR = BancoHelper.NumeroBanco.Sa_239;
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            santanderSR = BancoHelper.NumeroBanco.BANCOOB;
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(santanderSR, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));

            //Sofisa
            BancoHelper.NumeroBanco sofisa = BancoHelper.NumeroBanco.BCOSOFI;
            r.Add(new ParametrosTiposDesconto(sofisa, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(sofisa, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(sofisa, Layout.CNAB_240, 5, TiposDesconto.AntecipacaoPercentualDia));

            //Unicred
            sofisa = BancoHelper.NumeroBanco.UNICRED;
            r.Add(new ParametrosTiposDesconto(sofisa, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(sofisa, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(sofisa, Layout.CNAB_240, 5, TiposDesconto.AntecipacaoPercentualDia));

            //UnicredSC_PR
            BancoHelper.NumeroBanco unicredSc_Pr = BancoHelper.NumeroBanco.Unicred_Sc_Pr;
            r.Add(new ParametrosTiposDesconto(unicredSc_Pr, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(unicredSc_Pr, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(unicredSc_Pr, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(unicredSc_Pr, Layout.CNAB_400, 0, TiposDesconto.Indefinido));

            //UnicredRS
            BancoHelper.NumeroBanco unicredRs = BancoHelper.NumeroBanco.CCCMUNICREDCENTRALRS;
            r.Add(new ParametrosTiposDesconto(unicredRs, Layout.CNAB_400, 0, TiposDesconto.Indefinido));

            //Budget
            BancoHelper.NumeroBanco budget = BancoHelper.NumeroBanco.BUDGET;
            r.Add(new ParametrosTiposDesconto(budget, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));

            //Cresol
            BancoHelper.NumeroBanco cresol = BancoHelper.NumeroBanco.CRESOLCONFEDERACAO;
            r.Add(new ParametrosTiposDesconto(cresol, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));

            //Pine
            BancoHelper.NumeroBanco pine = BancoHelper.NumeroBanco.BCOPINE;
            r.Add(new ParametrosTiposDesconto(pine, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(pine, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(pine, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(pine, Layout.CNAB_240, 4, TiposDesconto.AntecipacaoValorDiaUtil));

            //Caixa Economica Federal SR
            r.Add(new ParametrosTiposDesconto(BancoHelper.NumeroBanco.Caixa_Econ_mica_Federal_SR_137, Layout.CNAB_400, 0, TiposDesconto.Indefinido));
            r.Add(new ParametrosTiposDesconto(BancoHelper.NumeroBanco.Caixa_Econ_mica_Federal_SR_080, Layout.CNAB_400, 0, TiposDesconto.Indefinido));

            //Cfui
            BancoHelper.NumeroBanco cfui = BancoHelper.NumeroBanco.CFUI;
            r.Add(new ParametrosTiposDesconto(cfui, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(cfui, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(cfui, Layout.CNAB_240, 5, TiposDesconto.AntecipacaoPercentualDia));

            //Itau SR
            r.Add(new ParametrosTiposDesconto(BancoHelper.NumeroBanco.Itau_SR_133, Layout.CNAB_400, 0, TiposDesconto.Indefinido));
            r.Add(new ParametrosTiposDesconto(BancoHelper.NumeroBanco.Itau_SR_211, Layout.CNAB_400, 0, TiposDesconto.Indefinido));

            //Mercantil e Desconto
            BancoHelper.NumeroBanco merDesconto = BancoHelper.NumeroBanco.BCOMERCANTILDOBRASIL;
            r.Add(new ParametrosTiposDesconto(merDesconto, Layout.CNAB_240, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(merDesconto, Layout.CNAB_240, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(merDesconto, Layout.CNAB_240, 3, TiposDesconto.AntecipacaoValorDiaCorrido));

            //Votorantim
            BancoHelper.NumeroBanco votorantim = BancoHelper.NumeroBanco.BCOVOTORANTIM;
            r.Add(new ParametrosTiposDesconto(votorantim, Layout.CNAB_400, 1, TiposDesconto.PontualidadeValor));

            //Bicbanco
            BancoHelper.NumeroBanco bicbanco = BancoHelper.NumeroBanco.BCOCCBBRASIL;
            r.Add(new ParametrosTiposDesconto(bicbanco, Layout.CNAB_400, 1, TiposDesconto.PontualidadeValor));

            //Citibank
            BancoHelper.NumeroBanco citibank = BancoHelper.NumeroBanco.BCOCITIBANK;
            r.Add(new ParametrosTiposDesconto(citibank, Layout.API, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(citibank, Layout.API, 2, TiposDesconto.PontualidadePercentual));

            //Ailos
            BancoHelper.NumeroBanco ailos = BancoHelper.NumeroBanco.COOPCENTRALAILOS;
            r.Add(new ParametrosTiposDesconto(ailos, Layout.CNAB_400, 1, TiposDesconto.PontualidadeValor));

            //Default
            r.Add(new ParametrosTiposDesconto(0, Layout.Indefinido, 1, TiposDesconto.PontualidadeValor));
            r.Add(new ParametrosTiposDesconto(0, Layout.Indefinido, 2, TiposDesconto.PontualidadePercentual));
            r.Add(new ParametrosTiposDesconto(0, Layout.Indefinido, 3, TiposDesconto.AntecipacaoValorDiaCorrido));
            r.Add(new ParametrosTiposDesconto(0, Layout.Indefinido, 4, TiposDesconto.AntecipacaoValorDiaUtil));
            r.Add(new ParametrosTiposDesconto(0, Layout.Indefinido, 5, TiposDesconto.AntecipacaoPercentualDia));

            return r;
        }
    }
}
