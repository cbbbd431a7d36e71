/*
 * Turns the occurrence and motive codes read from bank return files for boleto collection into
 * readable Portuguese descriptions, and holds three small helpers used when building remittance
 * files. DescricaoMovimentoRetorno is the public entry point: it picks a movement text from the
 * return code, the bank number and, for some branches, the file layout, then asks the private
 * DescricaoMotivoRetorno for a motive text and joins the two with " - ". The motive lookup first
 * splits by bank number, then usually by return code, and only then by motive code, so one motive
 * code can mean different things under different banks or returns. Nothing is stored between
 * calls: the lookups depend only on their arguments, MesArquivo reads the local clock, and
 * GravarArquivoDisco needs a live ASP.NET request and an existing temp folder.
 */
using Evvavex.Util;
using System;
using System.IO;
using System.Web;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    /// <summary>
    /// Has no fields, so no call leaves state for a later one. The two description lookups can be
    /// called from any number of threads at once. MesArquivo depends on the local clock and
    /// GravarArquivoDisco on the current web request and the file system. Only
    /// DescricaoMovimentoRetorno is public. The motive lookup is private and is reached only
    /// through it. The other three members are internal to the assembly.
    /// </summary>
    public static class FuncoesHelper
    {
        /// <summary>
        /// Builds the text for one return-file detail record. codigoRetorno must be the exact
        /// two-character occurrence code as read from the file; matching is ordinal and
        /// case-sensitive, so "6" or "ac" produce no movement text. numeroBanco chooses the wording
        /// inside many cases, and layout matters only in branches that test for CNAB_400. The
        /// result is the movement text, optionally followed by " - " and a motive text, and it is
        /// empty when neither lookup knows the codes. Example: ("06", "", 341) gives "06 -
        /// Liquidação Normal" without any motive lookup.
        /// </summary>
        public static string DescricaoMovimentoRetorno(string codigoRetorno, string codigoMotivo, int numeroBanco, Layout? layout = null, string codigoMotivoProtesto = "")
        {
            // Starts empty so the caller gets "" rather than null in two cases: a code with no
            // case label, or a case whose bank tests all fail and that has no else. For example,
            // bank 1 with code "16" matches neither the 643/341 test nor the 218 test and keeps
            // this value.
            string descricaoMovimentoRetorno = "";

            // The layout is looked up from the bank number only when the caller left it out. A
            // layout passed explicitly is used as is, even if the lookup would have given another.
            // The lookup still runs for codes whose branches never read the layout, such as "02"
            // or "49". So a bank number unknown to LayoutBancoHelper.RetornaLayout is passed to it
            // on every call that omits the layout.
            if (!layout.HasValue)
                layout = LayoutBancoHelper.RetornaLayout(numeroBanco);

            // Case labels cover "02" to "99" plus "AC" and "AB". "00", "01", "66", "67" and "70"
            // are not listed, so they keep the empty text, as do null and codes of any other
            // length. Inside a case the first true condition wins. Reordering the if/else chains
            // can therefore change the text of a bank that appears in more than one condition, and
            // banks that reach the final else share one default wording.
            switch (codigoRetorno)
            {
                // The bank number and layout play no part here: every bank gets the same
                // entry-confirmed text, and a motive for it may still be appended by the second
                // lookup.
                case "02":
                    descricaoMovimentoRetorno = "02 - Entrada Confirmada";
                    break;
                // As with "02", this text does not depend on the bank or layout. For bank 341 the
                // motive is then read from the table shared by return codes "03" and "60".
                // Example: ("03", "04", 341) becomes "03 - Entrada Rejeitada - 04 - Sigla do
                // Estado Inválida".
                case "03":
                    descricaoMovimentoRetorno = "03 - Entrada Rejeitada";
                    break;
                case "04":
                    // "04" separates bank 341, which reports an accepted change or new entry, from
                    // every other bank, which gets the portfolio-transfer wording. Layout is not
                    // consulted, so 748 under any layout takes the else branch.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "04 - Alteração de dados - Nova Entrada ou Alteração/Exclusão acatada";
                    else
                        descricaoMovimentoRetorno = "04 - Transferência de Carteira/Entrada";
                    break;
                case "05":
                    // Bank 341 is tested before 643. Any other bank, even one with no "05" wording
                    // of its own, falls to the portfolio-transfer/write-off text.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "05 - Alteração de dados - Baixa";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "05 - Campo Livre Alterado";
                    else
                        descricaoMovimentoRetorno = "05 - Transferência de Carteira/Baixa";
                    break;
                case "06":
                    // Five banks share the "Liquidação Normal" wording. Every other bank, in any
                    // layout, gets the shorter "06 - Liquidação". Trace: ("06", "15", 84) matches
                    // the list, and the bank 84 motive table adds cheque payment, so the result is
                    // "06 - Liquidação Normal - Título pago com cheque".
                    if (numeroBanco == 341 ||
                        numeroBanco == 643 ||
                        numeroBanco == 99 ||
                        numeroBanco == 460 ||
                        numeroBanco == 84)
                        descricaoMovimentoRetorno = "06 - Liquidação Normal";
                    else
                        descricaoMovimentoRetorno = "06 - Liquidação";
                    break;
                case "07":
                    // "07" means partial liquidation only for bank 341. Every other bank, 643
                    // included, gets the discount-instruction confirmation text.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "07 - Liquidação Parcial - Cobrança Inteligente (B2B)";
                    else
                        descricaoMovimentoRetorno = "07 - Confirmação do Recebimento da Instrução de Desconto";
                    break;
                case "08":
                    // Banks 341 and 643 read "08" as liquidation at a notary office. The rest read
                    // it as confirmation that a discount cancellation was received.
                    if (numeroBanco == 341 || numeroBanco == 643)
                        descricaoMovimentoRetorno = "08 - Liquidação em Cartório";
                    else
                        descricaoMovimentoRetorno = "08 - Confirmação do Recebimento do Cancelamento do Desconto";
                    break;
                case "09":

                    // Bank 748 joins the automatic write-off group only under CNAB_400. With any
                    // other layout it also fails the 341 and 643 tests and lands on "09 - Baixa".
                    // Banks 99, 46 and 84 match whatever the layout. Trace: bank 99 with motive
                    // "10" gives "09 - Baixado automaticamente via arquivo - Baixa comandada pelo
                    // cliente".
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                        numeroBanco == 99 ||
                        numeroBanco == 46 ||
                        numeroBanco == 84)
                        descricaoMovimentoRetorno = "09 - Baixado automaticamente via arquivo";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "09 - Baixa Simples";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "09 - Baixa Automática";
                    else
                        descricaoMovimentoRetorno = "09 - Baixa";

                    break;
                case "10":
                    // Three groups share out the write-off wording. 341 and 643 report a write-off
                    // because the title was paid. 99, 460 and 84 report a write-off following the
                    // branch's instructions. Every other bank gets the credit-cooperative text.
                    // Trace: ("10", "14", 99) gives "10 - Baixado conforme instruções da Agência -
                    // Título Protestado".
                    if (numeroBanco == 341 || numeroBanco == 643)
                        descricaoMovimentoRetorno = "10 - Baixa por ter sido liquidado";
                    else if (numeroBanco == 99 || numeroBanco == 460 ||
                            numeroBanco == 84)
                        descricaoMovimentoRetorno = "10 - Baixado conforme instruções da Agência";
                    else
                        descricaoMovimentoRetorno = "10 - Baixado conforme instruções da cooperativa de crédito";
                    break;
                case "11":
                    // Bank 399 is checked first, then 341 and 99, each with its own wording for
                    // titles still open. The generic "Em Ser" text covers everyone else, including
                    // 748 in either layout.
                    if (numeroBanco == 399)
                        descricaoMovimentoRetorno = "11 - Conciliação Mensal (Títulos em Ser)";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "11 - em ser (Só no retorno mensal)";
                    else if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "11 - Em Ser - Arquivo de Títulos pendentes";
                    else
                        descricaoMovimentoRetorno = "11 - Títulos em Carteira (Em Ser)";
                    break;
                case "12":
                    // The short abatement-granted text goes to 748 only under CNAB_400, and to
                    // 341, 99, 460 and 84 whatever the layout. 643 has its own confirmation text.
                    // Other banks, and 748 in any other layout, get the long confirmation text.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                        numeroBanco == 341 || numeroBanco == 99 || numeroBanco == 460 ||
                        numeroBanco == 84)
                        descricaoMovimentoRetorno = "12 - Abatimento concedido";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "12 - Confirma Abatimento";
                    else
                        descricaoMovimentoRetorno = "12 - Confirmação Recebimento Instrução de Abatimento";
                    break;
                case "13":
                    // Unlike "12", bank 643 is inside the short-wording group here, so it shares
                    // "13 - Abatimento cancelado" with 341, 99, 460, 84 and with 748 under
                    // CNAB_400.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                       numeroBanco == 341 || numeroBanco == 643 || numeroBanco == 99 ||
                       numeroBanco == 460 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "13 - Abatimento cancelado";
                    else
                        descricaoMovimentoRetorno = "13 - Confirmação Recebimento Instrução de Cancelamento Abatimento";
                    break;
                case "14":
                    // Same bank group and layout rule as "13". Only banks outside the group, or
                    // 748 in a layout other than CNAB_400, get the long confirmation of a due-date
                    // change.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                        numeroBanco == 341 || numeroBanco == 643 || numeroBanco == 99 ||
                        numeroBanco == 460 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "14 - Vencimento Alterado";
                    else
                        descricaoMovimentoRetorno = "14 - Confirmação Recebimento Instrução Alteração de Vencimento";
                    break;
                case "15":
                    // The parentheses make CNAB_400 a requirement for all five banks in the first
                    // group, not only for 748. Trace: bank 756 in a layout other than CNAB_400
                    // fails the first test, is not 341 or 643, and gets "15 - Franco de
                    // Pagamento". The same bank under CNAB_400 gets the notary liquidation text.
                    // For 84 with CNAB_400 and motive "00" the result is "15 - Liquidação em
                    // cartório - Título pago com dinheiro".
                    if ((numeroBanco == 748 || numeroBanco == 756 ||
                         numeroBanco == 422 || numeroBanco == 99 || numeroBanco == 84) &&
                        layout == Layout.CNAB_400)
                        descricaoMovimentoRetorno = "15 - Liquidação em cartório";
                    else if (numeroBanco == 341 || numeroBanco == 643)
                        descricaoMovimentoRetorno = "15 - Baixas Rejeitadas";
                    else
                        descricaoMovimentoRetorno = "15 - Franco de Pagamento";
                    break;
                case "16":
                    // There is no else, so banks other than 643, 341 and 218 keep an empty
                    // movement text for "16". Trace: ("16", "01", 341) gives "16 - Instrução
                    // rejeitada - 01 - Instrução/Ocorrência não Existente ", trailing space
                    // included.
                    if (numeroBanco == 643 || numeroBanco == 341)
                        descricaoMovimentoRetorno = "16 - Instrução rejeitada";
                    else if (numeroBanco == 218)
                        descricaoMovimentoRetorno = "16 - Liquidação por Compensação (Pago em Outro Banco)";
                    break;
                case "17":
                    // Bank 341 reads "17" as a rejected change, and its motive comes from the
                    // table kept for this code. 99 and 84 share a short
                    // liquidation-after-write-off text, and every other bank gets the longer one.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "17 - Alteração/Exclusão de Dados Rejeitada";
                    else if (numeroBanco == 99 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "17 - Liquidação após baixa ou Título não registrado";
                    else
                        descricaoMovimentoRetorno = "17 - Liquidação Após Baixa ou Liquidação Título não Registrado";
                    break;
                case "18":
                    // Only bank 99 reads "18" as a depository adjustment. All other banks, 341
                    // included, get the contractual-collection wording. Trace: ("18", "41", 341)
                    // gives "18 - Cobrança Contratual - Instruções/Alterações Rejeitadas/Pendentes
                    // - 41 - Automaticamente Rejeitada ".
                    if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "18 - Acerto de Depositária";
                    else
                        descricaoMovimentoRetorno = "18 - Cobrança Contratual - Instruções/Alterações Rejeitadas/Pendentes";
                    break;
                case "19":
                    // Bank 643 says "Ordem" where the others say "Instrução". For bank 99 this
                    // code also reaches the only motive table keyed by codigoMotivoProtesto, so
                    // ("19", "00", 99, null, "A") gives "19 - Confirmação Recebimento Instrução de
                    // Protesto - Aceito".
                    if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "19 - Confirmação Recebimento de Ordem de Protesto";
                    else
                        descricaoMovimentoRetorno = "19 - Confirmação Recebimento Instrução de Protesto";
                    break;
                case "20":
                    // Four wordings exist for a protest suspension: one for 341, one for 643, one
                    // shared by 99 and 84, and the generic suspension/cancellation text for the
                    // rest.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "20 - Confirmação Recebimento Instrução de Sustação de Protesto /Tarifa";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "20 - Confirma Recebimento de Ordem de Sustação";
                    else if (numeroBanco == 99 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "20 - Confirmação Recebimento Instrução Sustação de Protesto";
                    else
                        descricaoMovimentoRetorno = "20 - Confirmação Recebimento Instrução de Sustação/Cancelamento de Protesto";
                    break;
                case "21":
                    // Only bank 99 reads "21" as an adjustment of the participant control. For
                    // every other bank it confirms a do-not-protest instruction.
                    if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "21 - Acerto do Controle do Participante";
                    else
                        descricaoMovimentoRetorno = "21 - Confirmação Recebimento Instrução não Protestar";
                    break;
                case "22":
                    // Only bank 643 has a "22" text, so every other bank returns an empty movement
                    // text unless a motive is found.
                    if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "22 - Seu número alterado";
                    break;
                case "23":

                    // Five bank-specific wordings come before the generic notary remittance text.
                    // Bank 748 gets its own text only under CNAB_400. In another layout it is not
                    // 341, 643, 99 or 84 either, so it receives the generic "Remessa a Cartório"
                    // text.
                    if (numeroBanco == 748 && layout == Layout.CNAB_400)
                        descricaoMovimentoRetorno = "23 - Entrada de título em cartório";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "23 - Protesto enviado a Cartório/Tarifa";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "23 - Título enviado para cartório";
                    else if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "23 - Entrada do Título em Cartório";
                    else if (numeroBanco == 84)
                        descricaoMovimentoRetorno = "23 - Entrada de título no Cartório";
                    else
                        descricaoMovimentoRetorno = "23 - Remessa a Cartório (Aponte em Cartório)";
                    break;
                case "24":
                    // Bank 99, and 748 under CNAB_400, read "24" as an entry rejected for an
                    // irregular CEP. 341 and 643 refer to protest orders, and the rest to
                    // withdrawal from the notary office. Trace: ("24", "48", 99) gives "24 -
                    // Entrada rejeitada por CEP irregular - CEP inválido".
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                        numeroBanco == 99)
                        descricaoMovimentoRetorno = "24 - Entrada rejeitada por CEP irregular";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "24 - Instrução de protesto sustada";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "24 - Confirma recebimento de ordem de não protestar";
                    else
                        descricaoMovimentoRetorno = "24 - Retirada de Cartório e Manutenção em Carteira";
                    break;
                case "25":
                    // Only bank 341 reads "25" as allegations of the payer. The four-digit
                    // allegation motives live in that bank's table for this code, for example
                    // ("25", "1339", 341) gives "25 - Alegações do pagador - 1339 - Não Recebeu a
                    // Mercadoria ".
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "25 - Alegações do pagador";
                    else
                        descricaoMovimentoRetorno = "25 - Protestado e Baixado (Baixa por Ter Sido Protestado)";
                    break;
                case "26":
                    // Three banks are special for "26": 341 with a notice tariff, 237 with a
                    // rejection that points to the negativation service, and 460 with a
                    // cancellation. Any other bank gets the plain rejected-instruction text, and
                    // in the last region the motive comes from the table shared with "02", "03"
                    // and "30".
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "26 - Tarifa de aviso de cobrança";
                    else if (numeroBanco == 237)
                        descricaoMovimentoRetorno = "26 - Instrução Rejeitada (utilizar serviço Negativação)";
                    else if (numeroBanco == 460)
                        descricaoMovimentoRetorno = "26 - Instrução Cancelada";
                    else
                        descricaoMovimentoRetorno = "26 - Instrução Rejeitada";
                    break;
                case "27":
                    // Bank 399 is tested first, then the group of 748 under CNAB_400 with 99 and
                    // 460, then 341. Any other bank gets the confirmation of a change to other
                    // data. Bank 99 also has a motive table for this return code.
                    if (numeroBanco == 399)
                        descricaoMovimentoRetorno = "27 - Alteração de Instrução pelo Cedente";
                    else if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                         numeroBanco == 99 || numeroBanco == 460)
                        descricaoMovimentoRetorno = "Baixa rejeitada";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "27 - Tarifa de extrato posição (B40X)";
                    else
                        descricaoMovimentoRetorno = "27 - Confirmação do Pedido de Alteração de Outros Dados";
                    break;
                case "28":
                    // Fee and cost debits have five wordings. 399 speaks of notary expenses, 748
                    // under CNAB_400 of a tariff, 341 of a liquidation-list tariff and 643 of
                    // correspondent costs. Everyone else gets the generic text. Trace: ("28",
                    // "04", 99) gives "28 - Débito de Tarifas/Custas - Tarifa de protesto".
                    if (numeroBanco == 399)
                        descricaoMovimentoRetorno = "28 - Despesas de cartório";
                    else if ((numeroBanco == 748 && layout == Layout.CNAB_400))
                        descricaoMovimentoRetorno = "28 - Tarifa";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "28 - Tarifa de relação das liquidações";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "28 - Débito de Tarifas/Custas - Correspondentes";
                    else
                        descricaoMovimentoRetorno = "28 - Débito de Tarifas/Custas";
                    break;
                case "29":
                    // Bank 237 and the generic branch mean the same thing and differ only in
                    // "Pagador" versus "Sacado". 748 needs CNAB_400 for its payer-rejection text.
                    // 341 uses "29" for a tariff on overdue titles.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400))
                        descricaoMovimentoRetorno = "29 - Rejeição do Sacado";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "29 - Tarifa de manutenção de títulos vencidos";
                    else if (numeroBanco == 237)
                        descricaoMovimentoRetorno = "29 - Ocorrências do Pagador";
                    else
                        descricaoMovimentoRetorno = "29 - Ocorrências do Sacado";
                    break;
                case "30":
                    // For rejected data changes, 99 and 84 share one text, and 341 treats "30" as
                    // a monthly tariff debit. All other banks get "Alteração de Dados Rejeitada".
                    // For banks in the last region, the motive comes from the shared rejection
                    // table.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "30 - Débito mensal de tarifas (Para entradas e Baixas)";
                    else if (numeroBanco == 99 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "30 - Alteração de Outros Dados Rejeitados";
                    else
                        descricaoMovimentoRetorno = "30 - Alteração de Dados Rejeitada";
                    break;
                case "31":
                    // Only bank 399 has a "31" text, and no motive table exists for this code, so
                    // other banks get an empty result unless a later table matches the motive key.
                    if (numeroBanco == 399)
                        descricaoMovimentoRetorno = "31 - Transferência de Carteira Rejeitada";
                    break;
                case "32":
                    // There is no else, so only the first group and 341 get a "32" text. The
                    // CNAB_400 test binds to 748 alone, so 460 matches in any layout. Trace:
                    // ("32", "86", 99) gives "32 - Instrução Rejeitada - Seu número inválido",
                    // while bank 756 keeps an empty movement text.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400) ||
                        (numeroBanco == 99 || numeroBanco == 460 || numeroBanco == 84))
                        descricaoMovimentoRetorno = "32 - Instrução Rejeitada";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "32 - Baixa por ter sido protestado";
                    break;
                case "33":
                    // 748 under CNAB_400, 341, and 99 together with 84 each have their own "33"
                    // text. The credit-apportionment wording covers every other bank.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400))
                        descricaoMovimentoRetorno = "33 - Confirmação do Pedido de Alteração de Outros Dados";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "33 - Custas de protesto";
                    else if (numeroBanco == 99 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "33 - Confirmação Pedido Alteração Outros Dados";
                    else
                        descricaoMovimentoRetorno = "33 - Confirmação da Alteração dos Dados do Rateio de Crédito";
                    break;
                case "34":
                    // The structure mirrors "33": 748 only under CNAB_400, then 341, then 99 and
                    // 84, with the apportionment-cancellation text as the default.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400))
                        descricaoMovimentoRetorno = "34 - Retirado de cartório e Manutenção de Carteira";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "34 - Custas de sustação";
                    else if (numeroBanco == 99 || numeroBanco == 84)
                        descricaoMovimentoRetorno = "34 - Retirado de Cartório e Manutenção Carteira";
                    else
                        descricaoMovimentoRetorno = "34 - Confirmação do Cancelamento dos Dados do Rateio de Crédito";
                    break;
                case "35":
                    // Bank 99 uses a shorter direct-debit de-scheduling text than the generic
                    // confirmation. 748 needs CNAB_400 for its acceptance text and otherwise falls
                    // to that generic confirmation.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400))
                        descricaoMovimentoRetorno = "35 - Aceite do sacado";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "35 - Custas de cartório distribuidor";
                    else if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "35 - Desagendamento do débito automático";
                    else
                        descricaoMovimentoRetorno = "35 - Confirmação do Desagendamento do Débito Automático";
                    break;
                case "36":
                    // Bank 748 under CNAB_400 reads "36" as a rejected write-off and 341 as a
                    // notice cost. All others read it as confirmation that an e-mail or SMS was
                    // sent.
                    if ((numeroBanco == 748 && layout == Layout.CNAB_400))
                        descricaoMovimentoRetorno = "36 - Baixa rejeitada";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "36 - Custas de edital";
                    else
                        descricaoMovimentoRetorno = "36 - Confirmação de envio de e-mail/SMS";
                    break;
                case "37":
                    // From "37" through "45", bank 341 always receives tariff or cost wording,
                    // while every other bank gets the e-mail, deadline, number-change or cheque
                    // meaning shown in the else branch.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "37 - Tarifa de emissão de Boleto/Tarifa de envio de duplicata";
                    else
                        descricaoMovimentoRetorno = "37 - Envio de e-mail/SMS rejeitado";
                    break;
                case "38":
                    // The else text keeps its repeated spaces and its reference to field 28.3.p
                    // exactly as stored. Callers that compare descriptions must match them
                    // literally.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "38 - Tarifa de instrução";
                    else
                        descricaoMovimentoRetorno = "38 - Confirmação  de  alteração  do  Prazo  Limite  de  Recebimento  (a  data  deve  ser informada no campo 28.3.p)";
                    break;
                case "39":
                    // Bank 341 reads "39" as an occurrences tariff. The other banks read it as
                    // confirmation that the receipt deadline was waived.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "39 - Tarifa de ocorrências";
                    else
                        descricaoMovimentoRetorno = "39 - Confirmação de Dispensa de Prazo Limite de Recebimento";
                    break;
                case "40":
                    // There is a four-way split: 341, 237 and 643 each have a text, and a generic
                    // one covers the remaining banks. 237 and the generic branch carry the same
                    // meaning with different nouns for the party who set the title number.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "40 - Tarifa mensal de emissão de Boleto/Tarifa mensal de envio de duplicata";
                    else if (numeroBanco == 237)
                        descricaoMovimentoRetorno = "40 - Confirmação daalteraçãodonúmerodo título dado pelobeneficiario";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "40 - Tarifa de Entrada (debitada na Liquidação)";
                    else
                        descricaoMovimentoRetorno = "40 - Confirmação da alteração do número do título dado pelo cedente";
                    break;
                case "41":
                    // Bank 341 gets another monthly tariff debit text. Every other bank gets a
                    // confirmation of the change to the participant control number.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "41 - Débito mensal de tarifas - Extrato de posição (B4EP/B4OX)";
                    else
                        descricaoMovimentoRetorno = "41 - Confirmação da alteração do número controle do Participante";
                    break;
                case "42":
                    // Bank 237 and the default carry the same meaning, a change of payer data,
                    // with "Pagador" versus "Sacado". 341 again maps to a monthly tariff debit.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "42 - Débito mensal de tarifas - Outras instruções";
                    else if (numeroBanco == 237)
                        descricaoMovimentoRetorno = "42 - Confirmação da alteração dos dados do Pagador";
                    else
                        descricaoMovimentoRetorno = "42 - Confirmação da alteração dos dados do Sacado";
                    break;
                case "43":
                    // Bank 643 reports a write-off because of protest here, tested after 341's
                    // monthly debit and before the generic guarantor-data confirmation.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "43 - Débito mensal de tarifas - Manutenção de títulos vencidos";
                    else if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "43 - Baixado por ter sido protestado";
                    else
                        descricaoMovimentoRetorno = "43 - Confirmação da alteração dos dados do Sacador/Avalista";
                    break;
                case "44":
                    // For "44" and "45", every bank except 341 gets a cheque-payment text. 341 has
                    // monthly debits for other occurrences and for protest instead.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "44 - Débito mensal de tarifas - Outras ocorrências";
                    else
                        descricaoMovimentoRetorno = "44 - Título pago com cheque devolvido";
                    break;
                case "45":
                    // This is the second of the cheque pair. Any bank but 341 sees a title paid
                    // with a cleared cheque.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "45 - Débito mensal de tarifas - Protesto";
                    else
                        descricaoMovimentoRetorno = "45 - Título pago com cheque compensado";
                    break;
                case "46":
                    // From "46" on the roles reverse: banks 237 and 246 form the special group,
                    // and the tariff or cost wording becomes the default. Bank 341 therefore falls
                    // through to the monthly debit for protest suspension.
                    if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "46 - Instrução para cancelar protesto confirmada";
                    else
                        descricaoMovimentoRetorno = "46 - Débito mensal de tarifas - Sustação de protesto";
                    break;
                case "47":
                    // This uses the same 237/246 grouping as "46". Other banks get a write-off
                    // with transfer to discount.
                    if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "47 - Instrução para protesto para fins falimentares confirmada";
                    else
                        descricaoMovimentoRetorno = "47 - Baixa com tranferência para desconto";
                    break;
                case "48":
                    // 237 and 246 confirm a transfer of portfolio or collection mode. Other banks
                    // see costs of a judicial suspension.
                    if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "48 - Confirmação de instrução de transferência de carteira/modalidade de cobrança";
                    else
                        descricaoMovimentoRetorno = "48 - Custas de sustação judicial";
                    break;
                case "49":
                    // This text is unconditional. Codes "02", "03", "49", "50", "63", "74", "75",
                    // "77", "87", "89" to "93", "AC" and "AB" all give one text regardless of bank
                    // or layout.
                    descricaoMovimentoRetorno = "49 - Alteração de contrato de cobrança";
                    break;
                case "50":
                    // The stored text ends with a space, which stays in the result and, when a
                    // motive follows, sits just before the " - " separator.
                    descricaoMovimentoRetorno = "50 - Título pago com cheque pendente de liquidação ";
                    break;
                case "51":
                    // This is a three-way split between 341, the 237/246 pair and the rest. The
                    // last two differ only in "pagador" versus "sacado", and the default keeps a
                    // trailing space.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "51 - Tarifa mensal referente a entradas bancos correspondentes na carteira";
                    else if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "51 - Título DDA reconhecido pelo pagador";
                    else
                        descricaoMovimentoRetorno = "51 - Título DDA reconhecido pelo sacado ";
                    break;
                case "52":
                    // This mirrors "51" for a title the payer did not recognise, with the same
                    // three-way bank split.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "52 - Tarifa mensal baixas na carteira";
                    else if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "52 - Título DDA não reconhecido pelo pagador";
                    else
                        descricaoMovimentoRetorno = "52 - Título DDA não reconhecido pelo sacado";
                    break;
                case "53":
                    // 237 and 246 report a refusal by the registration system. Others, 341
                    // included, get a monthly write-off tariff for correspondent banks.
                    if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "53 - Título DDA recusado pela CIP";
                    else
                        descricaoMovimentoRetorno = "53 - Tarifa mensal baixas em bancos correspondentes na carteira";
                    break;
                case "54":
                    // This is the same 237/246 versus default split: a confirmed write-off of a
                    // negativated title against a monthly liquidation tariff.
                    if (numeroBanco == 237 || numeroBanco == 246)
                        descricaoMovimentoRetorno = "54 - Confirmação da Instrução de Baixa de Título Negativado sem Protesto";
                    else
                        descricaoMovimentoRetorno = "54 - Tarifa mensal de liquidações na carteira";
                    break;
                case "55":
                    // From "55" to "62" bank 246 alone is special. Every other bank gets a tariff,
                    // cost, cancellation or rejection text, except for "58" and "59", which have
                    // no general default.
                    if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "55 - Confirmação de Pedido de Dispensa de Multa";
                    else
                        descricaoMovimentoRetorno = "55 - Tarifa mensal de liquidações em bancos correspondentes na carteira";
                    break;
                case "56":
                    // The extra parentheses change nothing. Bank 246 alone gets the
                    // fine-collection confirmation, and everyone else sees irregularity costs.
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "56 - Confirmação do Pedido de Cobrança de Multa";
                    else
                        descricaoMovimentoRetorno = "56 - Custas de irregularidade";
                    break;
                case "57":
                    // Bank 246 confirms an interest change. Every other bank gets "57 - Instrução
                    // cancelada". For 341 that text is then joined with a motive from the table it
                    // shares with return code "02".
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "57 - Confirmação do Pedido de Alteração de Cobrança de Juros";
                    else
                        descricaoMovimentoRetorno = "57 - Instrução cancelada";
                    break;
                case "58":
                    // Only bank 246 has a "58" text, so every other bank returns an empty movement
                    // text for it.
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "58 - Confirmação do Pedido de Alteração do Valor/Data de Desconto";
                    break;
                case "59":
                    // 246 and 341 each have a "59" text and there is no default, so other banks
                    // keep it empty.
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "59 - Confirmação do Pedido de Alteração do Beneficiário do Título";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "59 - Baixa por Crédito em C/C Através do SISPAG";
                    break;
                case "60":
                    // Bank 341 reaches the default rejected-carnê-entry text. Its motive then
                    // comes from the same table as "03", so ("60", "11", 341) gives "60 - Entrada
                    // rejeitada carnê - 11 - CEP não Numérico".
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "60 - Confirmação do Pedido de Dispensa de Juros de Mora";
                    else
                        descricaoMovimentoRetorno = "60 - Entrada rejeitada carnê";
                    break;
                case "61":
                    // Bank 246 confirms a change of nominal value. The default is a tariff for
                    // movement notices.
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "61 - Confirmação de Alteração do Valor Nominal do Título";
                    else
                        descricaoMovimentoRetorno = "61 - Tarifa emissão aviso de movimentação de títulos (2154)";
                    break;
                case "62":
                    // This is the counterpart of "61": 246 confirms a change of maximum value, and
                    // the rest see the monthly debit for that notice tariff.
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "62 - Confirmação de Alteração do Valor Máximo do Título";
                    else
                        descricaoMovimentoRetorno = "62 - Débito mensal de tarifa - Aviso de movimentação de títulos (2154)";
                    break;
                case "63":
                    // The judicial suspension text is the same for every bank, and no bank region
                    // holds a motive table for "63".
                    descricaoMovimentoRetorno = "63 - Título sustado judicialmente";
                    break;
                case "64":
                    // There is no default, so only 246 and 341 produce a "64" text, with different
                    // meanings.
                    if ((numeroBanco == 246))
                        descricaoMovimentoRetorno = "64 - Confirmação de alteração do valor mínimo/percentual";
                    else if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "64 - Entrada Confirmada com Rateio de Crédito";
                    break;
                case "65":
                    // Codes "65", "71", "72" and "76" produce text only for bank 341. "68" is only
                    // for 99, and "69" for 341 or 99.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "65 - Pagamento com Cheque - Aguardando Compensação";
                    break;
                case "68":
                    // Only bank 99 has a "68" text.
                    if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "68 - Acerto dos dados do rateio de Crédito";
                    break;
                case "69":
                    // Bank 341 reads "69" as a returned cheque and 99 as cancellation of the
                    // apportionment data. Other banks get nothing.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "69 - Cheque Devolvido";
                    else if (numeroBanco == 99)
                        descricaoMovimentoRetorno = "69 - Cancelamento dos dados do rateio";
                    break;
                case "71":
                    // Bank 341 only: an entry registered and awaiting evaluation.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "71 - Entrada Registrada, Aguardando Avaliação";
                    break;
                case "72":
                    // Bank 341 only. The text is kept exactly as stored, doubled space included.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "72 - Baixa por Crédito em C/C Através do SISPAG  sem Título Correspondente";
                    break;
                case "73":
                    // Bank 341 reads "73" as an entry accepted in simple collection but not in
                    // contractual collection. Every other bank reads it as receipt of a
                    // negativation request.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "73 - Confirmação de Entrada na Cobrança Simples – Entrada não Aceita na Cobrança Contratual";
                    else
                        descricaoMovimentoRetorno = "73 - Confirmação recebimento pedido de negativação";
                    break;
                case "74":
                    // "74", "75" and "77" give one express-negativation text to every bank. For
                    // 341 the "74" motive comes from a four-digit table: ("74", "6023", 341) gives
                    // "74 - Instrução de negativação expressa rejeitada - 6023 - Título já
                    // Decursado ".
                    descricaoMovimentoRetorno = "74 - Instrução de negativação expressa rejeitada";
                    break;
                case "75":
                    descricaoMovimentoRetorno = "75 - Confirma o recebimento de instrução de entrada em negativação expressa";
                    break;
                case "76":
                    // Bank 341 only: a cleared cheque.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "76 - Cheque Compensado";
                    break;
                case "77":
                    descricaoMovimentoRetorno = "77 - Confirma o recebimento de instrução de exclusão de entrada em negativação expressa";
                    break;
                case "78":
                    // From "78" to "84", bank 748 is tested with no layout condition, unlike the
                    // earlier cases where its text required CNAB_400.
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "78 - Confirmação de recebimento de pedido de negativação";
                    else
                        descricaoMovimentoRetorno = "78 - Confirma o recebimento de instrução de cancelamento de negativação expressa";
                    break;
                case "79":
                    // Bank 748 confirms a request to exclude a negativation. The default is the
                    // informational express-negativation text. For 341 that default pairs with the
                    // postal-return table, so ("79", "6569", 341) gives "79 - Negativação expressa
                    // informacional - 6569 - Ar - Mudou-Se".
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "79 - Confirmação de recebimento de pedido de exclusão de negativação";
                    else
                        descricaoMovimentoRetorno = "79 - Negativação expressa informacional";
                    break;
                case "80":
                    // 748 and 756 each have their own negativation confirmation, 748 tested first.
                    // The default adds the tariff wording.
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "80 - Confirmação de entrada de negativação";
                    else if (numeroBanco == 756)
                        descricaoMovimentoRetorno = "80 - Confirmação da instrução de negativação";
                    else
                        descricaoMovimentoRetorno = "80 - Confirmação de entrada em negativação expressa - tarifa";
                    break;
                case "81":
                    // Only bank 748 has a "81" text.
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "81 - Entrada de negativação rejeitada";
                    break;
                case "82":
                    // Bank 748 confirms an excluded negativation. The default is the tariff for
                    // cancelling an express negativation.
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "82 - Confirmação de exclusão de negativação";
                    else
                        descricaoMovimentoRetorno = "82 - Confirmação o cancelamento de negativação expressa - tarifa";
                    break;
                case "83":
                    // Bank 748 reports a rejected exclusion. The default covers exclusion or
                    // cancellation by liquidation with a tariff.
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "83 - Exclusão de Negativação rejeitada";
                    else
                        descricaoMovimentoRetorno = "83 - Confirmação de Exclusão/Cancelamento de negativação expressa por liquidação - tarifa";
                    break;
                case "84":
                    // Only bank 748 has a "84" text.
                    if (numeroBanco == 748)
                        descricaoMovimentoRetorno = "84 - Exclusão de negativação por outros motivos";
                    break;
                case "85":
                    // Bank 1 reads "85" as the inclusion of a negativation, and its motive comes
                    // from the bank-1 table for this code. ("85", "03", 1) gives "85 - Inclusão de
                    // Negativação. - Pagador Negativado". Other banks get an electronic-collection
                    // tariff text.
                    if (numeroBanco == 1)
                        descricaoMovimentoRetorno = "85 - Inclusão de Negativação.";
                    else
                        descricaoMovimentoRetorno = "85 - Tarifa por boleto (Até 03 envios) cobrança ativa eletrônica";
                    break;
                case "86":
                    // Banks 1 and 341 share the e-mail tariff text, and the rest read "86" as an
                    // excluded negativation. Bank 1 still has its own "86" motive table, so ("86",
                    // "18", 1) joins the tariff text with "Negativação Excluída - Determinação
                    // Judicial".
                    if (numeroBanco == 1 || numeroBanco == 341)
                        descricaoMovimentoRetorno = "86 - Tarifa Email cobrança ativa eletrônica";
                    else
                        descricaoMovimentoRetorno = "86 - Exclusão de Negativação";
                    break;
                case "87":
                    // One SMS tariff text serves every bank.
                    descricaoMovimentoRetorno = "87 - Tarifa SMS cobrança ativa eletrôniva";
                    break;
                case "88":
                    // Bank 341 has its own wording. The default "88 - Tarifa mensal " keeps a
                    // trailing space.
                    if (numeroBanco == 341)
                        descricaoMovimentoRetorno = "88 - Tarifa Mensal por Boleto (até 03 Envios) Cobrança Ativa Eletrônica";
                    else
                        descricaoMovimentoRetorno = "88 - Tarifa mensal ";
                    break;
                case "89":
                    // Codes "89" to "93" are monthly tariff texts, the same for every bank. "90"
                    // and "92" carry a trailing space.
                    descricaoMovimentoRetorno = "89 - Tarifa mensal Email cobrança ativa eletrônica";
                    break;
                case "90":
                    descricaoMovimentoRetorno = "90 - Tarifa mensal SMS cobrança ativa eletrônica ";
                    break;
                case "91":
                    descricaoMovimentoRetorno = "91 - Tarifa mensal de exclusão de entrada em negativação expressa";
                    break;
                case "92":
                    descricaoMovimentoRetorno = "92 - Tarifa mensal de cancelamento de negativação expressa ";
                    break;
                case "93":
                    descricaoMovimentoRetorno = "93 - Tarifa mensal de Exclusão/Cancelamento de negativação expressa por liquidação";
                    break;
                case "94":
                    // Bank 246 confirms an instruction to suspend and change the due date. Every
                    // other bank gets a do-not-negativate confirmation.
                    if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "94 - Confirmação de instrução de sustar e alterar vencimento";
                    else
                        descricaoMovimentoRetorno = "94 - Confirma recebimento de instrução de não negativar";
                    break;
                case "95":
                    // Only bank 246 has a "95" text.
                    if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "95 - Confirmação de alteração do campo livre";
                    break;
                case "96":
                    // From "96" to "99", only 643 and 246 have texts, 643 tested first. Every
                    // other bank gets an empty movement text.
                    if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "96 - Tarifa Sobre Instruções – Mês anterior";
                    else if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "96 - Confirmação de alteração do seu número";
                    break;
                case "97":
                    if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "97 - Tarifa Sobre Baixas - Mês Anterior";
                    else if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "97 - Confirmação de agendamento de devolução";
                    break;
                case "98":
                    if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "98 - Tarifa Sobre Entradas – Mês Anterior";
                    else if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "98 - Confirmação de alteração de mora";
                    break;
                case "99":
                    if (numeroBanco == 643)
                        descricaoMovimentoRetorno = "99 - Tarifa Sobre Instruções de Protesto/Sustação – Mês Anterior";
                    else if (numeroBanco == 246)
                        descricaoMovimentoRetorno = "99 - Confirmação de alteração de multa";
                    break;
                case "AC":
                    // "AC" and "AB" are the only letter codes. Matching is case-sensitive, so "ac"
                    // or "Ab" get nothing, and their text ignores bank and layout.
                    descricaoMovimentoRetorno = "AC - Situação do Título – Cartório";
                    break;
                case "AB":
                    descricaoMovimentoRetorno = "AB - Cobrança à Creditar (em trânsito)";
                    break;
            }

            // A null or empty motive skips the second lookup. That is why DescricaoMotivoRetorno
            // can switch on codigoMotivo without a null check. It also means codigoMotivoProtesto
            // is never read unless codigoMotivo holds some value, even for bank 99 and code "19".
            if (!string.IsNullOrEmpty(codigoMotivo))
            {

                // The return code is passed along because most bank regions choose a table by it
                // before matching the motive. The layout is not passed, so no motive text depends
                // on it.
                var motivo = DescricaoMotivoRetorno(codigoRetorno, codigoMotivo, numeroBanco, codigoMotivoProtesto);
                // A motive code the tables do not know leaves the movement text unchanged. When
                // the movement text is empty but a motive is found, the result starts with " - ".
                // Trace: ("22", "03", 99) has no bank-99 movement text for "22" and no bank-99
                // motive table for it, so the result is "".
                if (!string.IsNullOrEmpty(motivo))
                    descricaoMovimentoRetorno = string.Format("{0} - {1}", descricaoMovimentoRetorno, motivo);
            }

            // The result is never null: every path leaves a string, empty at worst.
            return descricaoMovimentoRetorno;

        }

        /// <summary>
        /// Resolves the motive text in three levels: the bank number picks a region, the return
        /// code usually picks a table inside it, and the motive code picks the text. Banks 1, 422,
        /// 341, 643, 84 and 99 have regions of their own, and every other bank number shares the
        /// last one. Unknown combinations return "", which the caller treats as no motive.
        /// </summary>
        private static string DescricaoMotivoRetorno(string codigoRetorno, string codigoMotivo, int numeroBanco, string codigoMotivoProtesto = "")
        {
            // Empty by default so a bank region with no table for the return code returns "". Bank
            // 643 with "02" is one such case, because that region only handles "03", "15" and
            // "16".
            string descricaoMotivoRetorno = "";

            #region 1
            // Bank 1 has tables only for return codes "85" and "86". Any other code for this bank
            // leaves the motive empty even when codigoMotivo is filled.
            if (numeroBanco == 1)
            {
                if (codigoRetorno == "85")
                {
                    // Negativation outcomes for bank 1 are keyed "01" to "14" as exactly two
                    // digits, so a motive of "1" or "001" does not match.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "Negativação Aceita no BB";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Negativação Aceita no Agente Negativador";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Pagador Negativado";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Negativação recusada - Pagador menor de idade";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Negativação recusada - Espécie do Boleto não permitida";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Negativação recusada - Beneficiário não é Pessoa Jurídica";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Negativação recusada - Moeda do boleto diferente de Real";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Negativação recusada - Endereço do pagador inválido";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Negativação recusada - Vencimento superior a 5 anos";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Negativação recusada - Situação do boleto não permite negativação";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "Negativação recusada - Cadastro do beneficiário desatualizado";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "Negativação recusada - Boleto inexistente";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Negativação recusada - Pagador não identificado";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Negativação recusada - Insuficiência de saldo para cobrança de tarifa";
                            break;
                    }
                }
                else if (codigoRetorno == "86")
                {
                    // Exclusion reasons run from "01" to "20". Codes "03" to "16" share a prefix
                    // for items returned by the postal service and differ only in the reason after
                    // the dash.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "Negativação Cancelada no BB";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Negativação Excluída no Agente Negativador";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Mudou - se";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Endereço insuficiente";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Número inexistente";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Desconhecido";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Recusado";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Não procurado";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Ausente";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Falecido";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Informado pelo porteiro";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Endereço desconhecido";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -CEP incorreto";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Não especificado";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Caixa Postal inexistente";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Negativação Excluída - Devolução pelos correios -Imóvel inexistente";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Negativação Excluída - Data de ocorrência já decursada";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Negativação Excluída - Determinação Judicial";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "Negativação Excluída - Contestação / Declaração do interessado";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Negativação Excluída - Carta não retornou do Correio";
                            break;
                    }
                }
            }
            #endregion

            #region 422 
            else if (numeroBanco == 422)
            {
                // Bank 422 ignores the return code: the same three-digit table applies whether the
                // record is an entry, a rejection or anything else. Keys must keep their leading
                // zeros, so "7" does not find "007", and numbers missing from the sequence give no
                // text. Trace: ("02", "011", 422) gives "02 - Entrada Confirmada - Nosso Número
                // Fora da Faixa".
                switch (codigoMotivo)
                {
                    case "001":
                        descricaoMotivoRetorno = "Moeda Inválida";
                        break;
                    case "002":
                        descricaoMotivoRetorno = "Moeda Inválida para Carteira";
                        break;
                    case "007":
                        descricaoMotivoRetorno = "CEP não Corresponde UF";
                        break;
                    case "008":
                        descricaoMotivoRetorno = "Valor Juros ao Dia Maior que 5% do Valor do Título";
                        break;
                    case "009":
                        descricaoMotivoRetorno = "Uso Exclusivo não Numérico para Cobranca Express";
                        break;
                    case "010":
                        descricaoMotivoRetorno = "Impossibilidade de Registro - Contate o Seu Gerente";
                        break;
                    case "011":
                        descricaoMotivoRetorno = "Nosso Número Fora da Faixa";
                        break;
                    case "012":
                        descricaoMotivoRetorno = "CEP de Cidade Inexistente";
                        break;
                    case "013":
                        descricaoMotivoRetorno = "CEP Fora de Faixa da Cidade";
                        break;
                    case "014":
                        descricaoMotivoRetorno = "UF Inválido para CEP da Cidade";
                        break;
                    case "015":
                        descricaoMotivoRetorno = "CEP Zerado";
                        break;
                    case "016":
                        descricaoMotivoRetorno = "CEP não Consta na Tabela Safra";
                        break;
                    case "017":
                        descricaoMotivoRetorno = "CEP não Consta Tabela Banco Correspondente";
                        break;
                    case "019":
                        descricaoMotivoRetorno = "Protesto Impraticável";
                        break;
                    case "020":
                        descricaoMotivoRetorno = "Primeira Instrução de Cobrança Invalida";
                        break;
                    case "021":
                        descricaoMotivoRetorno = "Segunda Instrução de Cobrança Inválida";
                        break;
                    case "023":
                        descricaoMotivoRetorno = "Terceira Instrução de Cobrança Inválida";
                        break;
                    case "026":
                        descricaoMotivoRetorno = "Código de Operação/Ocorrência Inválido";
                        break;
                    case "027":
                        descricaoMotivoRetorno = "Operação Inválida para o Cliente";
                        break;
                    case "028":
                        descricaoMotivoRetorno = "Nosso Número não Numérico ou Zerado";
                        break;
                    case "029":
                        descricaoMotivoRetorno = "Nosso Número com Dígito de Controle Errado/Inconsistente";
                        break;
                    case "030":
                        descricaoMotivoRetorno = "Valor do Abatimento não Numérico ou Zerado";
                        break;
                    case "031":
                        descricaoMotivoRetorno = "Seu Número em Branco";
                        break;
                    case "032":
                        descricaoMotivoRetorno = "Código da Carteira Inválido";
                        break;
                    case "036":
                        descricaoMotivoRetorno = "Data de Emissão Inválida";
                        break;
                    case "037":
                        descricaoMotivoRetorno = "Data de Vencimento Inválida";
                        break;
                    case "038":
                        descricaoMotivoRetorno = "Depositária Inválida";
                        break;
                    case "039":
                        descricaoMotivoRetorno = "Depositária Inválida para o Cliente";
                        break;
                    case "040":
                        descricaoMotivoRetorno = "Depositária não Cadastrada no Banco";
                        break;
                    case "041":
                        descricaoMotivoRetorno = "Código de Aceite Inválido";
                        break;
                    case "042":
                        descricaoMotivoRetorno = "Espécie de Título Inválido";
                        break;
                    case "043":
                        descricaoMotivoRetorno = "Instrução de Cobrança Inválida";
                        break;
                    case "044":
                        descricaoMotivoRetorno = "Valor do Título não Numérico ou Zerado";
                        break;
                    case "046":
                        descricaoMotivoRetorno = "Valor de Juros não Numérico ou Zerado";
                        break;
                    case "047":
                        descricaoMotivoRetorno = "Data Limite para Desconto Inválida";
                        break;
                    case "048":
                        descricaoMotivoRetorno = "Valor do Desconto Inválido";
                        break;
                    case "049":
                        descricaoMotivoRetorno = "Valor IOF. não Numérico ou Zerado (Seguros)";
                        break;
                    case "051":
                        descricaoMotivoRetorno = "Código de Inscrição do Sacado Inválido";
                        break;
                    case "054":
                        descricaoMotivoRetorno = "Nome do Sacado em Branco";
                        break;
                    case "055":
                        descricaoMotivoRetorno = "Endereço do Sacado em Branco";
                        break;
                    case "056":
                        descricaoMotivoRetorno = "Cliente não Cadastrado";
                        break;
                    case "058":
                        descricaoMotivoRetorno = "Processo de Cartório Inválido";
                        break;
                    case "059":
                        descricaoMotivoRetorno = "Estado do Sacado Inválido";
                        break;
                    case "060":
                        descricaoMotivoRetorno = "CEP/Endereço Divergem do Correio";
                        break;
                    case "061":
                        descricaoMotivoRetorno = "Instrução Agendada para Agência";
                        break;
                    case "062":
                        descricaoMotivoRetorno = "Operação Inválida para a Carteira";
                        break;
                    case "064":
                        descricaoMotivoRetorno = "Título Inexistente (TFC)";
                        break;
                    case "065":
                        descricaoMotivoRetorno = "Operação / Titulo já Existente";
                        break;
                    case "066":
                        descricaoMotivoRetorno = "Título já Existe (TFC)";
                        break;
                    case "067":
                        descricaoMotivoRetorno = "Data de Vencimento Inválida para Protesto";
                        break;
                    case "068":
                        descricaoMotivoRetorno = "CEP do Sacado não Consta na Tabela";
                        break;
                    case "069":
                        descricaoMotivoRetorno = "Praça não Atendida pelo Serviço Cartório";
                        break;
                    case "070":
                        descricaoMotivoRetorno = "Agência Inválida";
                        break;
                    case "072":
                        descricaoMotivoRetorno = "Título já Existe (COB)";
                        break;
                    case "074":
                        descricaoMotivoRetorno = "Título Fora de Seqüência";
                        break;
                    case "078":
                        descricaoMotivoRetorno = "Título Inexistente (COB)";
                        break;
                    case "079":
                        descricaoMotivoRetorno = "Operação não Concluída";
                        break;
                    case "080":
                        descricaoMotivoRetorno = "Título já Baixado";
                        break;
                    case "083":
                        descricaoMotivoRetorno = "Prorrogação/Alteração de Vencimento Inválida";
                        break;
                    case "085":
                        descricaoMotivoRetorno = "Operação Inválida para a Carteira";
                        break;
                    case "086":
                        descricaoMotivoRetorno = "Abatimento Maior que Valor do Título";
                        break;
                    case "088":
                        descricaoMotivoRetorno = "Título Recusado Como Garantia (Sacado/Novo/Exclusivo/Alçada Comitê)";
                        break;
                    case "089":
                        descricaoMotivoRetorno = "Alteração de Data de Protesto Inválida";
                        break;
                    case "094":
                        descricaoMotivoRetorno = "Entrada Título Cobrança Direta Inválida";
                        break;
                    case "095":
                        descricaoMotivoRetorno = "Baixa Título Cobrança Direta Inválida";
                        break;
                    case "096":
                        descricaoMotivoRetorno = "Valor do Título Inválido";
                        break;
                    case "098":
                        descricaoMotivoRetorno = "PCB do TFC Divergem da PCB do COB";
                        break;
                    // Keys continue past "099" into "100" to "103", all about negativation
                    // instructions. They are still compared as three-character strings, not as
                    // numbers.
                    case "100":
                        descricaoMotivoRetorno = "Instrução não Permitida - Tít com Protesto (Se Título Protestado não Pode Negativar)";
                        break;
                    case "101":
                        descricaoMotivoRetorno = "Instrução Incompatível - Não Existe Instrução de Negativar para o Título";
                        break;
                    case "102":
                        descricaoMotivoRetorno = "Instrução não Permitida - Prazo Inválido para Negativação (Mínimo 2 Dias Corridos Após o Vencimento)";
                        break;
                    case "103":
                        descricaoMotivoRetorno = "Instrução não Permitida - Tít Inexistente";
                        break;
                }
            }
            #endregion

            #region 341
            else if (numeroBanco == 341)
            {
                #region Tabela 1
                // The tables for bank 341 are named in the region markers. This first one serves
                // both "02" and "57", so a cancelled instruction uses the same motive wording as
                // an entry confirmation.
                if (codigoRetorno == "02" || codigoRetorno == "57")
                {
                    // Only three motives exist here. Any other code under "02" or "57" leaves the
                    // motive empty and the caller returns the movement text alone.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "CEP sem atendimento de protesto no momento";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "02 - Estado com determinação legal que impede a inscrição de inadimplentes nos cadastros de proteção ao crédito no prazo solicitado – Prazo superior ao solicitado";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "03 - Boleto não liquidado no desconto de duplicatas e transferido para cobrança simples";
                            break;
                    }
                }
                else if (codigoRetorno == "03" || codigoRetorno == "60")
                {
                    // These are the rejection motives shared by return codes "03" and "60". Keys
                    // are two digits with many gaps, for example "06" and "16" are absent. Most
                    // texts start with their own code, so the joined result repeats the motive
                    // number after the movement text.
                    switch (codigoMotivo)
                    {
                        case "03":
                            descricaoMotivoRetorno = "03 - Não Foi Possível Atribuir a Agência pelo CEP ou CEP Inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "04 - Sigla do Estado Inválida";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "05 - Prazo da Operação Menor que Prazo Mínimo ou Maior que o Máximo";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "07 - Valor do Título Maior que 10.000.000,00";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "08 - Não Informado ou Deslocado";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "09 - Agência Encerrada";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "10 - Não Informado ou Deslocado";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "11 - CEP não Numérico";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "12 - Nome não Informado ou Deslocado (Bancos Correspondentes)";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "13 - CEP Incompatível com a Sigla do Estado";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "14 - Nosso Número já Registrado no Cadastro do Banco ou Fora da Faixa";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "15 - Nosso Número em Duplicidade no Mesmo Movimento";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "18 - Data de Entrada Inválida para Operar com esta Carteira";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "19 - Ocorrência Inválida";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "21 - Carteira não Aceita Depositária Correspondente, Estado da Agência diferente do Estado do Pagador ou Ag. Cobradora não Consta no Cadastro ou Encerrando";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "22 - Carteira não Permitida (Necessário Cadastrar Faixa Livre)";
                            break;
                        case "26":
                            descricaoMotivoRetorno = "26 - Agência/Conta não Liberada para Operar com Cobrança";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "27 - CNPJ do Beneficiário Inapto Devolução de Título em Garantia";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "29 - Categoria da Conta Inválida";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "30 - Entradas Bloqueadas, Conta Suspensa em Cobrança";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "31 - Conta não tem Permissão para Protestar (Contate Seu Gerente)";
                            break;
                        case "35":
                            descricaoMotivoRetorno = "35 - IOF Maior que 5%";
                            break;
                        case "36":
                            descricaoMotivoRetorno = "36 - Quantidade de Moeda Incompatível com Valor do Título";
                            break;
                        case "37":
                            descricaoMotivoRetorno = "37 - Não Numérico ou Igual a Zeros";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "42 - Nosso Número Fora de Faixa";
                            break;
                        case "52":
                            descricaoMotivoRetorno = "52 - Empresa não Aceita Banco Correspondente";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "53 - Empresa não Aceita Banco Correspondente - Cobrança Mensagem";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "54 - Banco Correspondente – Título com Vencimento Inferior a 15 Dias ";
                            break;
                        case "55":
                            descricaoMotivoRetorno = "55 - CEP não Pertence a Depositária Informada";
                            break;
                        case "56":
                            descricaoMotivoRetorno = "56 - Vencto. Superior a 180 Dias da Data de Entrada ";
                            break;
                        case "57":
                            descricaoMotivoRetorno = "57 - CEP só Depositária Bco. do Brasil com Vencto. Inferior a 8 Dias";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "60 - Valor do Abatimento Inválido ";
                            break;
                        case "61":
                            descricaoMotivoRetorno = "61 - Juros de Mora Maior que o Permitido";
                            break;
                        case "62":
                            descricaoMotivoRetorno = "62 - Valor do Desconto Maior que o Valor do Título";
                            break;
                        case "63":
                            descricaoMotivoRetorno = "63 - Valor da Importância por Dia de Desconto (Idd) não Permitido";
                            break;
                        case "64":
                            descricaoMotivoRetorno = "64 - Data de Emissão do Título Inválida (Vendor) ";
                            break;
                        case "65":
                            descricaoMotivoRetorno = "65 - Taxa Inválida (Vendor)";
                            break;
                        case "66":
                            descricaoMotivoRetorno = "66 - Invalida/Fora de Prazo de Operação (Mínimo ou Máximo)";
                            break;
                        case "67":
                            descricaoMotivoRetorno = "67 - Valor do Título/Quantidade de Moeda Inválido";
                            break;
                        case "68":
                            descricaoMotivoRetorno = "68 - Carteira Inválida ou não Cadastrada no Intercâmbio da Cobrança ";
                            break;
                        case "90":
                            descricaoMotivoRetorno = "90 - Número da Linha da Mensagem Inválido ou Quantidade de Linhas Excedidas ";
                            break;
                        case "91":
                            descricaoMotivoRetorno = "91 - Dac Agência / Conta Corrente Inválido ";
                            break;
                        case "92":
                            descricaoMotivoRetorno = "92 - Dac Agência/Conta/Carteira/Nosso Número Inválido";
                            break;
                        case "93":
                            descricaoMotivoRetorno = "93 - Estado - Sigla Estado Inválida ";
                            break;
                        case "94":
                            descricaoMotivoRetorno = "94 - Estado - Sigla Estado Incompatível com CEP do Pagador";
                            break;
                        case "95":
                            descricaoMotivoRetorno = "95 - CEP do Pagador não Numérico ou Inválido ";
                            break;
                        case "96":
                            descricaoMotivoRetorno = "96 - Endereço / Nome / Cidade Pagador Inválido";
                            break;
                        case "98":
                            descricaoMotivoRetorno = "98 - Registro Mensagem sem Flash Cadastrado ou Flash Informado diferente do Cadastrado";
                            break;
                        case "99":
                            descricaoMotivoRetorno = "99 - Conta de Cobrança com Flash Cadastrado e sem Registro de Mensagem Correspondente";
                            break;
                    }
                }
                #endregion

                #region Tabela 2
                else if (codigoRetorno == "15")
                {
                    // These are the rejected write-off motives for "15", which bank 341 always
                    // labels "15 - Baixas Rejeitadas", because 341 is outside the CNAB_400 group
                    // in the movement switch. Only "04", "06", "07" and "08" are keys; "05" gives
                    // no motive.
                    switch (codigoMotivo)
                    {
                        case "04":
                            descricaoMotivoRetorno = "04 - Nosso Número em Duplicidade Num Mesmo Movimento 05 Solicitação de Baixa para Título já Baixado ou Liquidado";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "06 - Solicitação de Baixa para Título não Registrado no Sistema ";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "07 - Cobrança Prazo Curto - Solicitação de Baixa P/ Título não Registrado no Sistema";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "08 - Solicitação de Baixa para Título em Floating";
                            break;
                    }
                }
                #endregion

                #region Tabela 3
                else if (codigoRetorno == "16")
                {
                    // Motives for "16", rejected instructions, run from "01" to "51" with gaps.
                    // Several texts carry a trailing space that ends up at the very end of the
                    // caller's result.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "01 - Instrução/Ocorrência não Existente ";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "03 - Conta não tem Permissão para Protestar (Contate Seu Gerente)";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "06 - Nosso Número Igual a Zeros ";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "09 - CNPJ/CPF do Sacador/Avalista Inválido";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "14 - Registro em Duplicidade ";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "15 - CNPJ/CPF Informado sem Nome do Sacador/Avalista";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "19 - Valor do Abatimento Maior que 90% do Valor do Título ";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "20 - Existe Sustacao de Protesto Pendente para o Titulo";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "21 - Título não Registrado no Sistema ";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "22 - Título Baixado ou Liquidado";
                            break;
                        case "23":
                            descricaoMotivoRetorno = "23 - Instrução não Aceita ";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "24 - Instrução Incompatível - Existe Instrução de Protesto para o Título";
                            break;
                        case "25":
                            descricaoMotivoRetorno = "25 - Instrução Incompatível - Não Existe Instrução de Protesto para o Título ";
                            break;
                        case "26":
                            descricaoMotivoRetorno = "26 - Instrução não Aceita por já Ter Sido Emitida a Ordem de Protesto Ao Cartório";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "27 - Instrução não Aceita por não Ter Sido Emitida a Ordem de Protesto Ao Cartório ";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "28 - Já Existe Uma Mesma Instrução Cadastrada Anteriormente para o Título";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "29 - Valor Líquido + Valor do Abatimento diferente do Valor do Título Registrado ";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "30 - Existe Uma Instrução de não Protestar Ativa para o Título";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "31 - Existe Uma Ocorrência do Pagador que Bloqueia a Instrução ";
                            break;
                        case "32":
                            descricaoMotivoRetorno = "32 - Depositária do Título = 9999 ou Carteira não Aceita Protesto";
                            break;
                        case "33":
                            descricaoMotivoRetorno = "33 - Alteração de Vencimento Igual À Registrada no Sistema ou que Torna o Título Vencido ";
                            break;
                        case "34":
                            descricaoMotivoRetorno = "34 - Instrução de Emissão de Aviso de Cobrança para Título Vencido Antes do Vencimento";
                            break;
                        case "35":
                            descricaoMotivoRetorno = "35 - Solicitação de Cancelamento de Instrução Inexistente ";
                            break;
                        case "36":
                            descricaoMotivoRetorno = "36 - Título Sofrendo Alteração de Controle (Agência/Conta/Carteira/Nosso Número)";
                            break;
                        case "37":
                            descricaoMotivoRetorno = "37 - Instrução não Permitida para a Carteira ";
                            break;
                        case "40":
                            descricaoMotivoRetorno = "40 - Instrução Incompatível – não Existe Instrução de Negativação Expressa para o Título";
                            break;
                        case "41":
                            descricaoMotivoRetorno = "41 - Instrução não Permitida – Título já Enviado para Negativação Expressa ";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "42 - Instrução não Permitida – Título com Negativação Expressa Concluída";
                            break;
                        case "43":
                            descricaoMotivoRetorno = "43 - Prazo Inválido para Negativação – Mínimo: 02 Dias Corridos Após o Vencimento ";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "45 - Instrução Incompatível para o Mesmo Título Nesta Data";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "47 - Instrução não Permitida – Espécie Inválida ";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "48 - Dados do Pagador Inválidos (CPF / CNPJ / Nome)";
                            break;
                        case "49":
                            descricaoMotivoRetorno = "49 - Dados do Endereço do Pagador Inválidos ";
                            break;
                        case "50":
                            descricaoMotivoRetorno = "50 - Data de Emissão do Título Inválida";
                            break;
                        case "51":
                            descricaoMotivoRetorno = "51 - Instrução não Permitida – Título com Negativação Expressa Agendada";
                            break;
                    }
                }
                #endregion

                #region Tabela 5
                else if (codigoRetorno == "17")
                {
                    // Motives for "17", rejected changes, are listed here. Many report that the
                    // new value equals the registered one. Trace: ("17", "13", 341) gives "17 -
                    // Alteração/Exclusão de Dados Rejeitada - 13 - Seu Número com o Mesmo Conteúdo
                    // ".
                    switch (codigoMotivo)
                    {
                        case "02":
                            descricaoMotivoRetorno = "02 - Agência Cobradora Inválida ou com o Mesmo Conteúdo ";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "04 - Sigla do Estado Inválida";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "05 - Data de Vencimento Inválida ou com o Mesmo Conteúdo ";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "06 - Valor do Título com Outra Alteração Simultânea";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "08 - Nome do Pagador com o Mesmo Conteúdo ";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "11 - CEP Inválido ";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "12 - Número Inscrição Inválido do Sacador Avalista ";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "13 - Seu Número com o Mesmo Conteúdo ";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "21 - Agência Cobradora não Consta no Cadastro de Depositária ou em Encerramento ";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "42 - Alteração Inválida para Título Vencido ";
                            break;
                        case "43":
                            descricaoMotivoRetorno = "43 - Alteração Bloqueada – Vencimento já Alterado ";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "53 - Instrução com o Mesmo Conteúdo ";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "54 - Data Vencimento para Bancos Correspondentes Inferior Ao Aceito pelo Banco ";
                            break;
                        case "55":
                            descricaoMotivoRetorno = "55 - Alterações Iguais para o Mesmo Controle (Agência/Conta/Carteira/Nosso Número) ";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "60 - Valor de IOF – Alteração não Permitida para Carteiras de N.S. – Moeda Variável ";
                            break;
                        case "61":
                            descricaoMotivoRetorno = "61 - Título já Baixado ou Liquidado ou não Existe Título Correspondente no Sistema ";
                            break;
                        case "66":
                            descricaoMotivoRetorno = "66 - Alteração não Permitida para Carteiras de Notas de Seguros – Moeda Variável ";
                            break;
                        case "67":
                            descricaoMotivoRetorno = "67 - Nome Inválido do Sacador Avalista ";
                            break;
                        case "72":
                            descricaoMotivoRetorno = "72 - Endereço Inválido – Sacador Avalista ";
                            break;
                        case "73":
                            descricaoMotivoRetorno = "73 - Bairro Inválido – Sacador Avalista ";
                            break;
                        case "74":
                            descricaoMotivoRetorno = "74 - Cidade Inválida – Sacador Avalista ";
                            break;
                        case "75":
                            descricaoMotivoRetorno = "75 - Sigla Estado Inválido – Sacador Avalista ";
                            break;
                        case "76":
                            descricaoMotivoRetorno = "76 - CEP Inválido – Sacador Avalista ";
                            break;
                        case "81":
                            descricaoMotivoRetorno = "81 - Alteração Bloqueada - Título com Negativação Expressa ou Protesto";
                            break;
                    }
                }
                #endregion

                #region Tabela 6
                else if (codigoRetorno == "18")
                {
                    // Only four motives exist for "18". Other codes under that return leave the
                    // motive empty.
                    switch (codigoMotivo)
                    {
                        case "16":
                            descricaoMotivoRetorno = "16 - Abatimento/Alteração do Valor do Título ou Solicitação de Baixa Bloqueados ";
                            break;
                        case "40":
                            descricaoMotivoRetorno = "40 - Não Aprovada Devido Ao Impacto na Elegibilidade de Garantias";
                            break;
                        case "41":
                            descricaoMotivoRetorno = "41 - Automaticamente Rejeitada ";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "42 - Confirma Recebimento de Instrução – Pendente de Análise";
                            break;
                    }
                }
                #endregion

                #region Tabela 16
                else if (codigoRetorno == "24")
                {
                    // Motives for "24" are four-digit keys, so the caller must pass all four
                    // digits; "3137" is found but "31" is not. Trace: ("24", "3137", 341) joins
                    // "24 - Instrução de protesto sustada" with "3137 - Aguardar Um Dia Util Apos
                    // o Vencto para Protestar ".
                    switch (codigoMotivo)
                    {
                        case "1610":
                            descricaoMotivoRetorno = "1610 - Documentação Solicitada Ao Beneficiário";
                            break;
                        case "3103":
                            descricaoMotivoRetorno = "3103 - Insuficiencia de Dados para Envio Ao Cartório";
                            break;
                        case "3111":
                            descricaoMotivoRetorno = "3111 - Sustação Solicitada Ag. Beneficiário ";
                            break;
                        case "3129":
                            descricaoMotivoRetorno = "3129 - Titulo não  Enviado a Cartorio";
                            break;
                        case "3137":
                            descricaoMotivoRetorno = "3137 - Aguardar Um Dia Util Apos o Vencto para Protestar ";
                            break;
                        case "3145":
                            descricaoMotivoRetorno = "3145 - Dm/Dmi sem Comprovante Autenticado ou Declaracao";
                            break;
                        case "3152":
                            descricaoMotivoRetorno = "3152 - Falta Contrato de Serv(Ag.Ced:Enviar) ";
                            break;
                        case "3160":
                            descricaoMotivoRetorno = "3160 - Nome do Pagador Incompleto/Incorreto";
                            break;
                        case "3178":
                            descricaoMotivoRetorno = "3178 - Nome do Beneficiário Incompleto/Incorreto ";
                            break;
                        case "3186":
                            descricaoMotivoRetorno = "3186 - Nome do Sacador Incompleto/Incorreto";
                            break;
                        case "3194":
                            descricaoMotivoRetorno = "3194 - Tit Aceito: Identif Assinante do Cheq ";
                            break;
                        case "3202":
                            descricaoMotivoRetorno = "3202 - Tit Aceito: Rasurado ou Rasgado";
                            break;
                        case "3210":
                            descricaoMotivoRetorno = "3210 - Tit Aceito: Falta Tit.(Ag.Ced:Enviar) ";
                            break;
                        case "3228":
                            descricaoMotivoRetorno = "3228 - Atos da Corregedoria Estadual";
                            break;
                        case "3236":
                            descricaoMotivoRetorno = "3236 - não  Foi Possivel Efetuar o Protesto ";
                            break;
                        case "3244":
                            descricaoMotivoRetorno = "3244 - Protesto Sustado / Beneficiário não Entregou a Documentação";
                            break;
                        case "3251":
                            descricaoMotivoRetorno = "3251 - Documentacao Irregular ";
                            break;
                        case "3269":
                            descricaoMotivoRetorno = "3269 - Data de Emissão do Título Inválida / Irregular";
                            break;
                        case "3277":
                            descricaoMotivoRetorno = "3277 - Especie Invalida para Protesto ";
                            break;
                        case "3285":
                            descricaoMotivoRetorno = "3285 - Praça não Atendida Pela Rede Bancária";
                            break;
                        case "3293":
                            descricaoMotivoRetorno = "3293 - Centralizadora de Protesto não  Recebeu a Documentacao ";
                            break;
                        case "3301":
                            descricaoMotivoRetorno = "3301 - CNPJ/CPF do Pagador Inválido / Incorreto";
                            break;
                        case "3319":
                            descricaoMotivoRetorno = "3319 - Sacador/Avalista e Pessoa Física ";
                            break;
                        case "3327":
                            descricaoMotivoRetorno = "3327 - CEP do Pagador Incorreto";
                            break;
                        case "3335":
                            descricaoMotivoRetorno = "3335 - Depositária Incompatível com CEP do Pagador ";
                            break;
                        case "3343":
                            descricaoMotivoRetorno = "3343 - CNPJ/CPF Sacador Invalido / Incorreto";
                            break;
                        case "3350":
                            descricaoMotivoRetorno = "3350 - Endereço do Pagador Insuficiente ";
                            break;
                        case "3368":
                            descricaoMotivoRetorno = "3368 - Praça Pagto Incompatível com Endereço";
                            break;
                        case "3376":
                            descricaoMotivoRetorno = "3376 - Falta Número/Espécie do Título ";
                            break;
                        case "3384":
                            descricaoMotivoRetorno = "3384 - Título Aceito S/ Assinatura do Sacador";
                            break;
                        case "3392":
                            descricaoMotivoRetorno = "3392 - Título Aceito S/ Endosso Beneficiário ou Irregular ";
                            break;
                        case "3400":
                            descricaoMotivoRetorno = "3400 - Título sem Local ou Data de Emissão";
                            break;
                        case "3418":
                            descricaoMotivoRetorno = "3418 - Título Aceito com Valor Extenso diferente do Numérico ";
                            break;
                        case "3426":
                            descricaoMotivoRetorno = "3426 - Título Aceito Definir Espécie da Duplicata";
                            break;
                        case "3434":
                            descricaoMotivoRetorno = "3434 - Data Emissão Posterior Ao Vencimento ";
                            break;
                        case "3442":
                            descricaoMotivoRetorno = "3442 - Título Aceito Documento não Protestável";
                            break;
                        case "3459":
                            descricaoMotivoRetorno = "3459 - Título Aceito Extenso Vencimento Irregular ";
                            break;
                        case "3467":
                            descricaoMotivoRetorno = "3467 - Título Aceito Falta Nome Favorecido";
                            break;
                        case "3475":
                            descricaoMotivoRetorno = "3475 - Título Aceito Falta Praça de Pagamento ";
                            break;
                        case "3483":
                            descricaoMotivoRetorno = "3483 - Título Aceito Falta CPF Assinante Cheque";
                            break;
                        case "3491":
                            descricaoMotivoRetorno = "3491 - Falta Número do Título (Seu Número) ";
                            break;
                        case "3509":
                            descricaoMotivoRetorno = "3509 - Cartório da Praça com Atividade Suspensa";
                            break;
                        case "3517":
                            descricaoMotivoRetorno = "3517 - Data Apresentacao Menor que a Data Vencimento ";
                            break;
                        case "3525":
                            descricaoMotivoRetorno = "3525 - Falta Comprovante da Prestacao de Servico";
                            break;
                        case "3533":
                            descricaoMotivoRetorno = "3533 - CNPJ/CPF Pagador Incompativel C/ Tipo de Documento ";
                            break;
                        case "3541":
                            descricaoMotivoRetorno = "3541 - CNPJ/CPF Sacador Incompativel C/ Especie";
                            break;
                        case "3558":
                            descricaoMotivoRetorno = "3558 - Tit Aceito: S/ Assinatura do Pagador ";
                            break;
                        case "3566":
                            descricaoMotivoRetorno = "3566 - Falta Data de Emissao do Titulo";
                            break;
                        case "3574":
                            descricaoMotivoRetorno = "3574 - Saldo Maior que o Valor do Titulo";
                            break;
                        case "3582":
                            descricaoMotivoRetorno = "3582 - Tipo de Endosso Invalido";
                            break;
                        case "3590":
                            descricaoMotivoRetorno = "3590 - Devolvido por Ordem Judicial ";
                            break;
                        case "3608":
                            descricaoMotivoRetorno = "3608 - Dados do Titulo não  Conferem com Disquete";
                            break;
                        case "3616":
                            descricaoMotivoRetorno = "3616 - Pagador e Sacador Avalista são a Mesma Pessoa ";
                            break;
                        case "3624":
                            descricaoMotivoRetorno = "3624 - Comprovante Ilegivel para Conferencia e Microfilmagem";
                            break;
                        case "3632":
                            descricaoMotivoRetorno = "3632 - Confirmar Se Sao Dois Emitentes ";
                            break;
                        case "3640":
                            descricaoMotivoRetorno = "3640 - Endereco do Pagador Igual Ao do Sacador ou do Portador";
                            break;
                        case "3657":
                            descricaoMotivoRetorno = "3657 - Endereco do Beneficiário Incompleto ou não  Informado ";
                            break;
                        case "3665":
                            descricaoMotivoRetorno = "3665 - Endereco do Emitente no Cheque Igual Ao do Banco Pagador";
                            break;
                        case "3673":
                            descricaoMotivoRetorno = "3673 - Falta Motivo da Devolucao no Cheque ou Ilegivel ";
                            break;
                        case "3681":
                            descricaoMotivoRetorno = "3681 - Titulo com Direito de Regresso Vencido";
                            break;
                        case "3699":
                            descricaoMotivoRetorno = "3699 - Titulo Apresentado em Duplicidade ";
                            break;
                        case "3707":
                            descricaoMotivoRetorno = "3707 - Lc Emitida Manualmente (Titulo do Banco/Ca)";
                            break;
                        case "3715":
                            descricaoMotivoRetorno = "3715 - Não Protestar Lc (Titulo do Banco/Ca) ";
                            break;
                        case "3723":
                            descricaoMotivoRetorno = "3723 - Eliminar o Protesto da Lc (Titulo do Banco/Ca)";
                            break;
                        case "3731":
                            descricaoMotivoRetorno = "3731 - Titulo Ja Protestado ";
                            break;
                        case "3749":
                            descricaoMotivoRetorno = "3749 - Titulo - Falta Traducao por Tradutor Publico";
                            break;
                        case "3756":
                            descricaoMotivoRetorno = "3756 - Falta Declaracao de Saldo Assinada no Titulo ";
                            break;
                        case "3764":
                            descricaoMotivoRetorno = "3764 - Contrato de Cambio - Falta Conta Grafica";
                            break;
                        case "3772":
                            descricaoMotivoRetorno = "3772 - Pagador Falecido ";
                            break;
                        case "3780":
                            descricaoMotivoRetorno = "3780 - Especie de Titulo que o Banco não  Protesta";
                            break;
                        case "3798":
                            descricaoMotivoRetorno = "3798 - Ausencia do Documento Fisico ";
                            break;
                        case "3806":
                            descricaoMotivoRetorno = "3806 - Ordem de Protesto Sustada, Motivo";
                            break;
                        case "3814":
                            descricaoMotivoRetorno = "3814 - Pagador Apresentou Quitação do Título ";
                            break;
                        case "3822":
                            descricaoMotivoRetorno = "3822 - Pagador Irá Negociar com Beneficiário";
                            break;
                        case "3830":
                            descricaoMotivoRetorno = "3830 - CPF Incompatível com a Espécie do Título ";
                            break;
                        case "3848":
                            descricaoMotivoRetorno = "3848 - Título de Outra Jurisdição Territorial";
                            break;
                        case "3855":
                            descricaoMotivoRetorno = "3855 - Título com Emissão Anterior a Concordata do Pagador ";
                            break;
                        case "3863":
                            descricaoMotivoRetorno = "3863 - Pagador Consta na Lista de Falência";
                            break;
                        case "3871":
                            descricaoMotivoRetorno = "3871 - Apresentante não Aceita Publicação de Edital ";
                            break;
                        case "3889":
                            descricaoMotivoRetorno = "3889 - Cartório com Problemas Operacionais";
                            break;
                        case "3897":
                            descricaoMotivoRetorno = "3897 - Envio de Titulos para Protesto Temporariamente paralisado ";
                            break;
                        case "3905":
                            descricaoMotivoRetorno = "3905 - Beneficiário com Conta em Cobranca Suspensa";
                            break;
                        case "3913":
                            descricaoMotivoRetorno = "3913 - CEP do Pagador É Uma Caixa Postal ";
                            break;
                        case "3921":
                            descricaoMotivoRetorno = "3921 - Espécie não Protestável no Estado";
                            break;
                        case "3939":
                            descricaoMotivoRetorno = "3939 - Falta Endereço ou Documento do Sacador Avalista ";
                            break;
                        case "3947":
                            descricaoMotivoRetorno = "3947 - Corrigir a Especie do Titulo";
                            break;
                        case "3954":
                            descricaoMotivoRetorno = "3954 - Erro de Preenchimento  do  Titulo ";
                            break;
                        case "3962":
                            descricaoMotivoRetorno = "3962 - Valor Divergente Entre Titulo e Comprovante";
                            break;
                        case "3970":
                            descricaoMotivoRetorno = "3970 - Condominio não Pode Ser Protestado P/ Fins Falimentares ";
                            break;
                        case "3988":
                            descricaoMotivoRetorno = "3988 - Vedada Intimacao por Edital para Protesto Falimentar";
                            break;
                    }
                }
                #endregion

                #region Tabela 23

                else if (codigoRetorno == "25")
                {
                    // These are the four-digit allegation motives for "25". Texts ending in ":" or
                    // "Em:" are returned as stored, because this method adds nothing after them.
                    switch (codigoMotivo)
                    {
                        case "1313":
                            descricaoMotivoRetorno = "1313 - Solicita a Prorrogação do Vencimento para:";
                            break;
                        case "1321":
                            descricaoMotivoRetorno = "1321 - Solicita a Dispensa Dos Juros de Mora";
                            break;
                        case "1339":
                            descricaoMotivoRetorno = "1339 - Não Recebeu a Mercadoria ";
                            break;
                        case "1347":
                            descricaoMotivoRetorno = "1347 - A Mercadoria chegou Atrasada";
                            break;
                        case "1354":
                            descricaoMotivoRetorno = "1354 - A Mercadoria chegou Avariada ";
                            break;
                        case "1362":
                            descricaoMotivoRetorno = "1362 - A Mercadoria chegou Incompleta";
                            break;
                        case "1370":
                            descricaoMotivoRetorno = "1370 - A Mercadoria não Confere com o Pedido ";
                            break;
                        case "1388":
                            descricaoMotivoRetorno = "1388 - A Mercadoria Está À Disposição";
                            break;
                        case "1396":
                            descricaoMotivoRetorno = "1396 - Devolveu a Mercadoria ";
                            break;
                        case "1404":
                            descricaoMotivoRetorno = "1404 - Não Recebeu a Fatura";
                            break;
                        case "1412":
                            descricaoMotivoRetorno = "1412 - A Fatura Está em Desacordo com a Nota Fiscal ";
                            break;
                        case "1420":
                            descricaoMotivoRetorno = "1420 - Pedido de Compra Foi Cancelado";
                            break;
                        case "1438":
                            descricaoMotivoRetorno = "1438 - A Duplicata Foi Cancelada ";
                            break;
                        case "1446":
                            descricaoMotivoRetorno = "1446 - Que Nada Deve ou Comprou";
                            break;
                        case "1453":
                            descricaoMotivoRetorno = "1453 - Que Mantém Entendimentos com o Sacador ";
                            break;
                        case "1461":
                            descricaoMotivoRetorno = "1461 - Que Pagará o Título Em:";
                            break;
                        case "1479":
                            descricaoMotivoRetorno = "1479 - Que Pagou o Título Diretamente Ao Beneficiário Em: ";
                            break;
                        case "1487":
                            descricaoMotivoRetorno = "1487 - Que Pagará o Título Diretamente Ao Beneficiário Em:";
                            break;
                        case "1495":
                            descricaoMotivoRetorno = "1495 - Que o Vencimento Correto É: ";
                            break;
                        case "1503":
                            descricaoMotivoRetorno = "1503 - Valor que tem Desconto ou Abatimento De:";
                            break;
                        case "1719":
                            descricaoMotivoRetorno = "1719 - Pagador não Foi Localizado; Confirmar Endereço ";
                            break;
                        case "1727":
                            descricaoMotivoRetorno = "1727 - Pagador Está em Regime de Concordata";
                            break;
                        case "1735":
                            descricaoMotivoRetorno = "1735 - Pagador Está em Regime de Falência ";
                            break;
                        case "1750":
                            descricaoMotivoRetorno = "1750 - Pagador Se Recusa a Pagar Juros Bancários";
                            break;
                        case "1768":
                            descricaoMotivoRetorno = "1768 - Pagador Se Recusa a Pagar Comissão de Permanência ";
                            break;
                        case "1776":
                            descricaoMotivoRetorno = "1776 - Não Foi Possível a Entrega do Boleto Ao Pagador";
                            break;
                        case "1784":
                            descricaoMotivoRetorno = "1784 - Boleto não Entregue, Mudou-Se/Desconhecido ";
                            break;
                        case "1792":
                            descricaoMotivoRetorno = "1792 - Boleto não Entregue, CEP Errado/Incompleto";
                            break;
                        case "1800":
                            descricaoMotivoRetorno = "1800 - Boleto não Entregue, Número não Existe/Endereço Incompleto ";
                            break;
                        case "1834":
                            descricaoMotivoRetorno = "1834 - Boleto Dda, Divida Reconhecida pelo Pagador";
                            break;
                        case "1842":
                            descricaoMotivoRetorno = "1842 - Boleto Dda, Divida não Reconhecida pelo Pagador";
                            break;
                    }
                }
                #endregion

                #region Tabela 49
                else if (codigoRetorno == "74")
                {
                    // These are the four-digit negativation rejection motives for "74". Only seven
                    // keys exist, and the gap between "6031" and "6163" gives no text.
                    switch (codigoMotivo)
                    {
                        case "6007":
                            descricaoMotivoRetorno = "6007 - Inclusão Bloqueada Face a Determinação Judicial ";
                            break;
                        case "6015":
                            descricaoMotivoRetorno = "6015 - Inconsistências Nas Informações de Endereço";
                            break;
                        case "6023":
                            descricaoMotivoRetorno = "6023 - Título já Decursado ";
                            break;
                        case "6031":
                            descricaoMotivoRetorno = "6031 - Inclusão Condicionada a Apresentação de Documento de Dívida";
                            break;
                        case "6163":
                            descricaoMotivoRetorno = "6163 - Exclusão não Permitida, Registro Suspenso ";
                            break;
                        case "6171":
                            descricaoMotivoRetorno = "6171 - Exclusão para Registro Inexistente";
                            break;
                        case "6379":
                            descricaoMotivoRetorno = "6379 - Rejeição por Dado(S) Inconsistente(S)";
                            break;
                    }
                }
                #endregion

                #region Tabela 50 

                else if (codigoRetorno == "79")
                {
                    // These are the four-digit postal and delivery-receipt motives for "79". Bank
                    // 341 return codes not listed in this region, such as "06" or "32", produce no
                    // motive at all.
                    switch (codigoMotivo)
                    {
                        case "6049":
                            descricaoMotivoRetorno = "6049 - Informação Dos Correios – Mudou-Se ";
                            break;
                        case "6056":
                            descricaoMotivoRetorno = "6056 - Informação Dos Correios – Devolvido por Informação Prestada pelo Sindico ou Porteiro";
                            break;
                        case "6064":
                            descricaoMotivoRetorno = "6064 - Informação Dos Correios – Devolvido por Inconsistência no Endereço ";
                            break;
                        case "6072":
                            descricaoMotivoRetorno = "6072 - Informação Dos Correios – Desconhecido";
                            break;
                        case "6080":
                            descricaoMotivoRetorno = "6080 - Informação Dos Correios – Recusado ";
                            break;
                        case "6098":
                            descricaoMotivoRetorno = "6098 - Informação Dos Correios – Ausente";
                            break;
                        case "6106":
                            descricaoMotivoRetorno = "6106 - Informação Dos Correios – não Procurado ";
                            break;
                        case "6114":
                            descricaoMotivoRetorno = "6114 - Informação Dos Correios – Falecido";
                            break;
                        case "6122":
                            descricaoMotivoRetorno = "6122 - Informação Dos Correios – não Especificado ";
                            break;
                        case "6130":
                            descricaoMotivoRetorno = "6130 - Informação Dos Correios – Caixa Postal Inexistente";
                            break;
                        case "6148":
                            descricaoMotivoRetorno = "6148 - Informação Dos Correios – Devolução do Comunicado do Correio ";
                            break;
                        case "6155":
                            descricaoMotivoRetorno = "6155 - Informação Dos Correios – Outros Motivos";
                            break;
                        case "6478":
                            descricaoMotivoRetorno = "6478 - Ar - Entregue com Sucesso ";
                            break;
                        case "6486":
                            descricaoMotivoRetorno = "6486 - Inclusao para Registro Ja Existente/Recusado";
                            break;
                        case "6494":
                            descricaoMotivoRetorno = "6494 - Ar - Carta ExtraviadaeNão Entregue ";
                            break;
                        case "6502":
                            descricaoMotivoRetorno = "6502 - Ar - Carta RoubadaeNão Entregue";
                            break;
                        case "6510":
                            descricaoMotivoRetorno = "6510 - Ar - Ausente - Encaminhado para Entrega Interna ";
                            break;
                        case "6528":
                            descricaoMotivoRetorno = "6528 - Ar Inutilizado - Não Retirado Nos Correios Após 3 Tentativas";
                            break;
                        case "6536":
                            descricaoMotivoRetorno = "6536 - Ar - Endereco Incorreto ";
                            break;
                        case "6544":
                            descricaoMotivoRetorno = "6544 - Ar - Não Procurado – Devolvido Ao Remetente";
                            break;
                        case "6551":
                            descricaoMotivoRetorno = "6551 - Ar - Não Entregue por Falta de Apresentar Documento com Foto ";
                            break;
                        case "6569":
                            descricaoMotivoRetorno = "6569 - Ar - Mudou-Se";
                            break;
                        case "6577":
                            descricaoMotivoRetorno = "6577 - Ar - Desconhecido ";
                            break;
                        case "6585":
                            descricaoMotivoRetorno = "6585 - Ar - Recusado";
                            break;
                        case "6593":
                            descricaoMotivoRetorno = "6593 - Ar - Endereco Insuficiente ";
                            break;
                        case "6601":
                            descricaoMotivoRetorno = "6601 - Ar - Não Existe o Numero Indicado";
                            break;
                        case "6618":
                            descricaoMotivoRetorno = "6618 - Ar – Ausente ";
                            break;
                        case "6627":
                            descricaoMotivoRetorno = "6627 - Ar - Carta não  Procurada na Unidade Dos Correios";
                            break;
                        case "6635":
                            descricaoMotivoRetorno = "6635 - Ar – Falecido ";
                            break;
                        case "6643":
                            descricaoMotivoRetorno = "6643 - Ar - Devido a Devolucao do Comunicado do Correio";
                            break;
                    }
                }
                #endregion
            }

            #endregion

            #region 643
            else if (numeroBanco == 643)
            {
                // Bank 643 uses two-character motives that may be digits or upper-case letters,
                // such as "AA" or "G1", and matching is case-sensitive. Only return codes "03",
                // "15" and "16" have tables. Trace: ("03", "AA", 643) gives "03 - Entrada
                // Rejeitada - Serviço de cobrança inválido".
                if (codigoRetorno == "03")
                {
                    switch (codigoMotivo)
                    {
                        case "03":
                            descricaoMotivoRetorno = "CEP inválido – Não temos cobrador – Cobrador não Localizado";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Sigla do Estado inválida";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Data de Vencimento inválida ou fora do prazo mínimo";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Código do Banco inválido";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nome do sacado não informado";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Logradouro não informado";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Registro em duplicidade";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "Data de desconto inválida ou maior que a data de vencimento";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Valor de IOF não numérico";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Movimento para título não cadastrado no sistema";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Valor de desconto + abatimento maior que o valor do título";
                            break;
                        case "25":
                            descricaoMotivoRetorno = "CNPJ ou CPF do sacado inválido (aceito com restrições)";
                            break;
                        case "26":
                            descricaoMotivoRetorno = "Espécie de documento inválida";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "Data de emissão do título inválida";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "Seu número não informado";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "CEP é igual a espaço ou zeros; ou não numérico";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "Valor do título não numérico ou inválido";
                            break;
                        case "36":
                            descricaoMotivoRetorno = " Valor de permanência (mora) não numérico";
                            break;
                        case "37":
                            descricaoMotivoRetorno = "Valor de permanência inconsistente, pois, dentro de um mês, será maior que o valor do título";
                            break;
                        case "38":
                            descricaoMotivoRetorno = "Valor de desconto/abatimento não numérico ou inválido";
                            break;
                        case "39":
                            descricaoMotivoRetorno = "Valor de abatimento não numérico";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Título já existente em nossos registros. Nosso número não aceito ";
                            break;
                        case "43":
                            descricaoMotivoRetorno = "Título enviado em duplicidade nesse movimento";
                            break;
                        case "44":
                            descricaoMotivoRetorno = "Título zerado ou em branco; ou não numérico na remessa";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Título enviado fora da faixa de Nosso Número, estipulada para o cliente";
                            break;
                        case "51":
                            descricaoMotivoRetorno = "Tipo/Número de Inscrição Sacador/Avalista Inválido";
                            break;
                        case "52":
                            descricaoMotivoRetorno = "Sacador/Avalista não informado";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Prazo de vencimento do título excede ao da contratação";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "Banco informado não é nosso correspondente 140-142";
                            break;
                        case "55":
                            descricaoMotivoRetorno = "Banco correspondente informado não cobra este CEP ou não possui faixas de CEP cadastradas";
                            break;
                        case "56":
                            descricaoMotivoRetorno = "Nosso número no correspondente não foi informado";
                            break;
                        case "57":
                            descricaoMotivoRetorno = "Remessa contendo duas instruções incompatíveis – não protestar e dias de protesto ou prazo para protesto inválido";
                            break;
                        case "58":
                            descricaoMotivoRetorno = "Entradas Rejeitadas – Reprovado no Represamento para Análise";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "CNPJ/CPF do sacado inválido – título recusado";
                            break;
                        case "87":
                            descricaoMotivoRetorno = "Excede Prazo máximo entre emissão e vencimento";
                            break;
                        // Letter keys start here and run through "ZU". The movement code "AB" and
                        // the motive key "AB" are unrelated: this one is read only under return
                        // "03" for bank 643.
                        case "AA":
                            descricaoMotivoRetorno = "Serviço de cobrança inválido";
                            break;
                        case "AB":
                            descricaoMotivoRetorno = "Serviço de '0' ou '5' e banco cobrador <> zeros";
                            break;
                        case "AE":
                            descricaoMotivoRetorno = "Título não possui abatimento";
                            break;
                        case "AI":
                            descricaoMotivoRetorno = "Nossa carteira inválida";
                            break;
                        case "AJ":
                            descricaoMotivoRetorno = "Modalidade com bancos correspondentes inválida";
                            break;
                        case "AL":
                            descricaoMotivoRetorno = "Sacado impedido de entrar nesta cobrança";
                            break;
                        case "AU":
                            descricaoMotivoRetorno = "Data da ocorrência inválida";
                            break;
                        case "AV":
                            descricaoMotivoRetorno = "Valor da tarifa de cobrança inválida";
                            break;
                        case "AX":
                            descricaoMotivoRetorno = "Título em pagamento parcial";
                            break;
                        case "BC":
                            descricaoMotivoRetorno = "Análise gerencial-sacado inválido p/operação crédito";
                            break;
                        case "BD":
                            descricaoMotivoRetorno = "Análise gerencial-sacado inadimplente";
                            break;
                        case "BE":
                            descricaoMotivoRetorno = "Análise gerencial-sacado difere do exigido";
                            break;
                        case "BF":
                            descricaoMotivoRetorno = "Análise gerencial-vencto excede vencto da operação de crédito";
                            break;
                        case "BG":
                            descricaoMotivoRetorno = "Análise gerencial-sacado com baixa liquidez";
                            break;
                        case "BH":
                            descricaoMotivoRetorno = "Análise gerencial-sacado excede concentração";
                            break;
                        case "CC":
                            descricaoMotivoRetorno = "Valor de iof incompatível com a espécie documento";
                            break;
                        case "CD":
                            descricaoMotivoRetorno = "Efetivação de protesto sem agenda válida";
                            break;
                        case "CE":
                            descricaoMotivoRetorno = "Título não aceito - pessoa física";
                            break;
                        case "CF":
                            descricaoMotivoRetorno = "Excede prazo máximo da entrada ao vencimento";
                            break;
                        case "CG":
                            descricaoMotivoRetorno = "Título não aceito – por análise gerencia";
                            break;
                        case "CH":
                            descricaoMotivoRetorno = "Título em espera – em análise pelo banco";
                            break;
                        case "CJ":
                            descricaoMotivoRetorno = "Análise gerencial-vencto do titulo abaixo przcurto";
                            break;
                        case "CK":
                            descricaoMotivoRetorno = "Análise gerencial-vencto do titulo abaixo przlongo";
                            break;
                        case "CS":
                            descricaoMotivoRetorno = "Título rejeitado pela checagem de duplicatas";
                            break;
                        case "DA":
                            descricaoMotivoRetorno = "Análise gerencial – Entrada de Título Descontado com limite cancelado";
                            break;
                        case "DB":
                            descricaoMotivoRetorno = "Análise gerencial – Entrada de Título Descontado com limite vencido";
                            break;
                        case "DC":
                            descricaoMotivoRetorno = "Análise gerencial - cedente com limite cancelado";
                            break;
                        case "DD":
                            descricaoMotivoRetorno = "Análise gerencial – cedente é sacado e teve seu limite cancelado";
                            break;
                        case "DE":
                            descricaoMotivoRetorno = "Análise gerencial - apontamento no Serasa";
                            break;
                        case "DG":
                            descricaoMotivoRetorno = "Endereço sacador/avalista não informado";
                            break;
                        case "DH":
                            descricaoMotivoRetorno = "Cep do sacador/avalista não informado";
                            break;
                        case "DI":
                            descricaoMotivoRetorno = "Cidade do sacador/avalista não informado";
                            break;
                        case "DJ":
                            descricaoMotivoRetorno = "Estado do sacador/avalista inválido ou n informado";
                            break;
                        case "DM":
                            descricaoMotivoRetorno = "Cliente sem Código de Flash cadastrado no cobrador";
                            break;
                        case "DN":
                            descricaoMotivoRetorno = "Título Descontado com Prazo ZERO – Recusado";
                            break;
                        case "DP":
                            descricaoMotivoRetorno = "Data de Referência menor que a Data de Emissão do Título";
                            break;
                        case "DT":
                            descricaoMotivoRetorno = "Nosso Número do Correspondente não deve ser informado";
                            break;
                        case "EB":
                            descricaoMotivoRetorno = "HSBC não aceita endereço de sacado com mais de 38 caracteres";
                            break;
                        case "G1":
                            descricaoMotivoRetorno = "Endereço do sacador incompleto ( lei 12.039)";
                            break;
                        case "G2":
                            descricaoMotivoRetorno = "Sacador impedido de movimentar";
                            break;
                        case "G3":
                            descricaoMotivoRetorno = "Concentração de cep não permitida";
                            break;
                        case "G4":
                            descricaoMotivoRetorno = "Valor do título não permitido";
                            break;
                        case "HA":
                            descricaoMotivoRetorno = "Serviço e Modalidade Incompatíveis";
                            break;
                        case "HB":
                            descricaoMotivoRetorno = "Inconsistências entre Registros Título e Sacador";
                            break;
                        case "HC":
                            descricaoMotivoRetorno = "Ocorrência não disponível";
                            break;
                        case "HD":
                            descricaoMotivoRetorno = "Título com Aceite";
                            break;
                        case "HF":
                            descricaoMotivoRetorno = "Baixa Liquidez do Sacado";
                            break;
                        case "HG":
                            descricaoMotivoRetorno = "Sacado Informou que não paga Boletos";
                            break;
                        case "HH":
                            descricaoMotivoRetorno = "Sacado não confirmou a Nota Fiscal";
                            break;
                        case "H1":
                            descricaoMotivoRetorno = "Checagem Prévia não Efetuada";
                            break;
                        case "HJ":
                            descricaoMotivoRetorno = "Sacado desconhece compra e Nota Fiscal";
                            break;
                        case "HK":
                            descricaoMotivoRetorno = "Compra e Nota Fiscal canceladas pelo sacado";
                            break;
                        case "HL":
                            descricaoMotivoRetorno = "Concentração além do permitido pela área de Crédito";
                            break;
                        case "HM":
                            descricaoMotivoRetorno = "Vencimento acima do permitido pelo área de Crédito";
                            break;
                        case "HN":
                            descricaoMotivoRetorno = "Excede o prazo limite da operação";
                            break;
                        case "IX":
                            descricaoMotivoRetorno = "Título de Cartão de Crédito não aceita instruções";
                            break;
                        case "JB":
                            descricaoMotivoRetorno = "Título de Cartão de Crédito inválido para o Produto";
                            break;
                        case "JC":
                            descricaoMotivoRetorno = "Produto somente para Cartão de Crédito";
                            break;
                        case "JH":
                            descricaoMotivoRetorno = "CB Direta com operação de Desconto Automático";
                            break;
                        case "JI":
                            descricaoMotivoRetorno = "Espécie de Documento incompatível para produto de Cartão de Crédito";
                            break;
                        case "JK":
                            descricaoMotivoRetorno = "Produto não permite alterar Valor e Vencimento";
                            break;
                        case "JQ":
                            descricaoMotivoRetorno = "Título em Correspondente – Alteração não permitida";
                            break;
                        case "JS":
                            descricaoMotivoRetorno = "Título possui Desc/Abatim/Mora/Multa";
                            break;
                        case "JT":
                            descricaoMotivoRetorno = "Título possui Agenda";
                            break;
                        case "KC":
                            descricaoMotivoRetorno = "Título já Sustado";
                            break;
                        case "KD":
                            descricaoMotivoRetorno = "Serviço de Cobrança não permitido para carteira";
                            break;
                        case "KE":
                            descricaoMotivoRetorno = "Título possui caracteres não permitidos";
                            break;
                        case "ZQ":
                            descricaoMotivoRetorno = "Sem informação da Nota Fiscal Eletrônica";
                            break;
                        case "ZR":
                            descricaoMotivoRetorno = "Chave de Acesso NF Rejeitada";
                            break;
                        case "ZS":
                            descricaoMotivoRetorno = "Chave de Acesso NF Duplicada";
                            break;
                        case "ZT":
                            descricaoMotivoRetorno = "Quantidade NF excede a quantidade permitida (30)";
                            break;
                        case "ZU":
                            descricaoMotivoRetorno = "Chave de Acesso NF inválida";
                            break;
                    }
                }
                else if (codigoRetorno == "15")
                {
                    // Three write-off rejection motives serve "15". Any other code under that
                    // return leaves the motive empty.
                    switch (codigoMotivo)
                    {
                        case "05":
                            descricaoMotivoRetorno = "Solicitação de baixa para título já baixado ou liquidado";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Solicitação de baixa para título não registrado no sistema";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Solicitação de baixa para título em float";
                            break;
                    }
                }
                else if (codigoRetorno == "16")
                {
                    // These are the rejected-instruction motives for "16". Some keys repeat the
                    // "03" wording, such as "05", "14" and "44", while others reuse a key with
                    // another meaning, such as "20". Trace: ("16", "CT", 643) gives "16 -
                    // Instrução rejeitada - Título já baixado".
                    switch (codigoMotivo)
                    {
                        case "04":
                            descricaoMotivoRetorno = "Data de vencimento não numérica ou inválida";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Data de Vencimento inválida ou fora do prazo mínimo";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Registro em duplicidade";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "Data de desconto inválida ou maior que a data de vencimento";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Campo livre não informado";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Título não registrado no sistema";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Título baixado ou liquidado";
                            break;
                        case "26":
                            descricaoMotivoRetorno = "Espécie de documento inválida";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "Instrução não aceita, por não ter sido emitida ordem de protesto ao cartório";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "Título tem instrução de cartório ativa";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "Título não tem instrução de carteira ativa";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "Existe instrução de não protestar, ativa para o título";
                            break;
                        case "36":
                            descricaoMotivoRetorno = "Valor de permanência(mora) não numérico";
                            break;
                        case "37":
                            descricaoMotivoRetorno = "Título Descontado – Instrução não permitida para a carteira";
                            break;
                        case "38":
                            descricaoMotivoRetorno = "Valor do abatimento não numérico ou maior que a soma do valor do título + permanência + multa";
                            break;
                        case "39":
                            descricaoMotivoRetorno = "Título em cartório";
                            break;
                        case "40":
                            descricaoMotivoRetorno = "Instrução recusada – Reprovado no Represamento para Análise";
                            break;
                        case "44":
                            descricaoMotivoRetorno = "Título zerado ou em branco; ou não numérico na remessa";
                            break;
                        case "51":
                            descricaoMotivoRetorno = "Tipo/Número de Inscrição Sacador/Avalista Inválido";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Prazo de vencimento do título excede ao da contratação";
                            break;
                        case "57":
                            descricaoMotivoRetorno = "Remessa contendo duas instruções incompatíveis – não protestar e dias de protesto ou prazo para protesto inválido";
                            break;
                        case "AA":
                            descricaoMotivoRetorno = "Serviço de cobrança inválido";
                            break;
                        case "AE":
                            descricaoMotivoRetorno = "Título não possui abatimento";
                            break;
                        case "AG":
                            descricaoMotivoRetorno = "Movimento não permitido – Título à vista ou contra apresentação";
                            break;
                        case "AH":
                            descricaoMotivoRetorno = "Cancelamento de valores inválidos";
                            break;
                        case "AI":
                            descricaoMotivoRetorno = "Nossa carteira inválida";
                            break;
                        case "AK":
                            descricaoMotivoRetorno = "Título pertence a outro cliente";
                            break;
                        case "AU":
                            descricaoMotivoRetorno = "Data da ocorrência inválida";
                            break;
                        case "AY":
                            descricaoMotivoRetorno = "Título deve estar em aberto e vencido para acatar protesto";
                            break;
                        case "BA":
                            descricaoMotivoRetorno = "Banco Correspondente Recebedor não é o Cobrador Atual";
                            break;
                        case "BB":
                            descricaoMotivoRetorno = "Título deve estar em cartório para baixar";
                            break;
                        case "CB":
                            descricaoMotivoRetorno = "Título possui protesto efetivado/a efetivar hoje";
                            break;
                        case "CT":
                            descricaoMotivoRetorno = "Título já baixado";
                            break;
                        case "CW":
                            descricaoMotivoRetorno = "Título já transferido";
                            break;
                        case "DO":
                            descricaoMotivoRetorno = "Título em Prejuízo";
                            break;
                        case "IX":
                            descricaoMotivoRetorno = "Título de Cartão de Crédito não aceita instruções";
                            break;
                        case "JK":
                            descricaoMotivoRetorno = "Produto não permite alteração de valor de título";
                            break;
                        case "JQ":
                            descricaoMotivoRetorno = "Título em Correspondente – Não alterar Valor";
                            break;
                        case "JS":
                            descricaoMotivoRetorno = "Título possui Descontos/Abto/Mora/Multa";
                            break;
                        case "JT":
                            descricaoMotivoRetorno = "Título possui Agenda de Protesto/Devolução";
                            break;
                        // The numeric "99" sits after the letter keys. The order of labels in a
                        // switch has no effect, because each key can match only one label.
                        case "99":
                            descricaoMotivoRetorno = "Ocorrência desconhecida na remessa";
                            break;
                    }
                }
            }
            #endregion

            #region 84
            else if (numeroBanco == 84)
            {
                // Bank 84 chooses its tables by return code. Under "02", the key "00" means the
                // occurrence was accepted, so ("02", "00", 84) gives "02 - Entrada Confirmada -
                // Ocorrência aceita".
                if (codigoRetorno == "02")
                {
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Ocorrência aceita";
                            break;
                        case "01":
                            descricaoMotivoRetorno = "Código do Banco inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código do movimento não permitido para a carteira";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de vencimento anterior à data de emissão";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título inválido";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data da emissão inválida";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "Valor/Taxa de juros mora inválido";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "Nome do Pagador inválido";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo/num. de inscrição do Pagador inválidos";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "Endereço do Pagador não informado";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "CEP Inválido";
                            break;
                        case "50":
                            descricaoMotivoRetorno = "CEP referente a Banco correspondente";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Nº de inscrição do Pagador/avalista inválidos (CPF/CNPJ)";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "Pagador/avalista não informado";
                            break;
                    }
                }
                else if (codigoRetorno == "03")
                {
                    // These are the rejection motives for "03". "00" is not listed, so an accepted
                    // code here yields the movement text alone.
                    switch (codigoMotivo)
                    {
                        case "02":
                            descricaoMotivoRetorno = "Código do registro detalhe inválido";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Código da ocorrência inválida";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitida para a carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código de ocorrência não numérico";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Agência/conta/Digito - Inválido";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Nosso número duplicado";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Carteira inválida";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Identificação da emissão do bloqueto inválida";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de vencimento inválida";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento fora do prazo de operação";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Valor do Título inválido";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título inválida";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Espécie não permitida para a carteira";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data de emissão inválida";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "Código do desconto inválido";
                            break;
                        case "44":
                            descricaoMotivoRetorno = "Agência Beneficiário não prevista";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "Nome do pagador não informado";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo/número de inscrição do pagador inválidos";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "Endereço do pagador não informado";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "CEP Inválido";
                            break;
                        case "63":
                            descricaoMotivoRetorno = "Entrada para Título já cadastrado";
                            break;
                    }
                }
                else if (codigoRetorno == "06")
                {
                    // Liquidation motives distinguish cash ("00") from cheque ("15"). Return codes
                    // "15" and "17" reuse the same two keys and texts further down.
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Título pago com dinheiro";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Título pago com cheque";
                            break;
                    }
                }
                else if (codigoRetorno == "09")
                {
                    // Under "09" bank 84 reports either acceptance ("00") or a write-off commanded
                    // by the client ("10").
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Ocorrência aceita";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Baixa comandada pelo cliente";
                            break;
                    }
                }
                else if (codigoRetorno == "10")
                {
                    // The write-off reasons for "10" are branch instructions, protest, or expiry
                    // of the deadline ("16").
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Baixado conforme instruções da Agência";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Título Protestado";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Título Baixado pelo Banco por decurso Prazo";
                            break;
                    }
                }
                else if (codigoRetorno == "15")
                {
                    // This is the same cash/cheque pair as "06", here for liquidation at a notary
                    // office, whose movement text for 84 depends on CNAB_400.
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Título pago com dinheiro";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Título pago com cheque";
                            break;
                    }
                }
                else if (codigoRetorno == "17")
                {
                    // This is the same cash/cheque pair again, for liquidation after write-off or
                    // of a title that was never registered.
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Título pago com dinheiro";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Título pago com cheque";
                            break;
                    }
                }
                else if (codigoRetorno == "28")
                {
                    // Tariff and cost motives for "28" use keys "02" to "58" with gaps. "01", for
                    // instance, has no text for this bank.
                    switch (codigoMotivo)
                    {
                        case "02":
                            descricaoMotivoRetorno = "Tarifa de permanência título cadastrado";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Tarifa de Sustação/Exclusão Negativação";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Tarifa de Protesto/Inclusão Negativação";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Tarifa de outras instruções";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Tarifa de outras ocorrências";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Custas de Protesto";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "Tarifa de registro";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Tarifa título pago no banco cedente";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Tarifa título pago compensação";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Tarifa título baixado não pago";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Tarifa alteração de vencimento";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Tarifa concessão abatimento";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Tarifa cancelamento de abatimento";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "Tarifa concessão desconto";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Tarifa cancelamento desconto";
                            break;
                        case "41":
                            descricaoMotivoRetorno = "Tarifa título baixado decurso prazo";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tarifa título baixado protestado";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "Tarifa baixa por contabilidade";
                            break;
                        case "58":
                            descricaoMotivoRetorno = "Tarifa emissão Papeleta";
                            break;
                    }
                }
                else if (codigoRetorno == "30")
                {
                    // These are the rejected-change motives for "30". They partly overlap the "32"
                    // table, but each return code keeps its own copy of the wording.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "Código do Banco inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitido para a carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código da ocorrência não numérico";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de vencimento inválido";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de vencimento anterior à data de emissão";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento fora do prazo de operação";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data de emissão Inválida";
                            break;
                        case "26":
                            descricaoMotivoRetorno = "Código de juros de mora inválido";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "Valor/taxa de juros de mora inválido";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "Código de desconto inválido";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "Valor do desconto maior/igual ao valor do Título";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "Desconto a conceder não confere";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "Concessão de desconto já existente (Desconto anterior)";
                            break;
                        case "33":
                            descricaoMotivoRetorno = "Valor do abatimento inválido";
                            break;
                        case "34":
                            descricaoMotivoRetorno = "Valor do abatimento maior/igual ao valor do Título";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Código para baixa/devolução inválido";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo/número de inscrição do pagador inválidos";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "Cep Inválido";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Tipo/Número de inscrição do sacador/avalista inválidos";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "Sacador/avalista não informado";
                            break;
                        case "57":
                            descricaoMotivoRetorno = "Código da multa inválido";
                            break;
                        case "58":
                            descricaoMotivoRetorno = "Data da multa inválida";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "Movimento para Título não cadastrado";
                            break;
                        case "79":
                            descricaoMotivoRetorno = "Data de Juros de mora Inválida";
                            break;
                        case "80":
                            descricaoMotivoRetorno = "Data do desconto inválida";
                            break;
                    }
                }
                else if (codigoRetorno == "32")
                {
                    // These are the rejected-instruction motives for "32". "86" covers an invalid
                    // seu número and is the highest key.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "Código do Banco inválido";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Código do registro detalhe inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitido para a carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código de ocorrência não numérico";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Agência/Conta/dígito inválidos";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Carteira inválida";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de vencimento inválida";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de vencimento anterior à data de emissão";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento fora do prazo de operação";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Valor do título inválido";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título inválida";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Espécie não permitida para a carteira";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data de emissão inválida";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "Valor do desconto maior/igual ao valor do Título";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "Desconto a conceder não confere";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "Concessão de desconto - Já existe desconto anterior";
                            break;
                        case "33":
                            descricaoMotivoRetorno = "Valor do abatimento inválido";
                            break;
                        case "34":
                            descricaoMotivoRetorno = "Valor do abatimento maior/igual ao valor do Título";
                            break;
                        case "36":
                            descricaoMotivoRetorno = "Concessão abatimento - Já existe abatimento anterior";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Código para baixa/devolução inválido";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "Nome do Pagador não informado";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo/número de inscrição do Pagador inválidos";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "Endereço do Pagador não informado";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "CEP Inválido";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Tipo de inscrição do sacador/avalista inválido";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "Movimento para Título não cadastrado";
                            break;
                        case "86":
                            descricaoMotivoRetorno = "Seu número inválido";
                            break;
                    }
                }
            }
            #endregion

            #region 99
            else if (numeroBanco == 99)
            {
                // Bank 99 follows the same per-return-code pattern as 84 with its own wording.
                // Under "02" the key "00" again means the occurrence was acknowledged.
                if (codigoRetorno == "02")
                {
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Ocorrência aceita";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de vencimento anterior a data de emissão";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título inválido";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data da emissão inválida";
                            break;
                        case "38":
                            descricaoMotivoRetorno = "Prazo para protesto inválido";
                            break;
                        case "39":
                            descricaoMotivoRetorno = "Pedido para protesto não permitido para título";
                            break;
                        case "43":
                            descricaoMotivoRetorno = "Prazo para baixa e devolução inválido";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "Nome do Pagador inválido";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo/num. de inscrição do Pagador inválidos";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "Endereço do Pagador não informado";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "CEP irregular";
                            break;
                        case "50":
                            descricaoMotivoRetorno = "CEP referente a Banco correspondente";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Nº de inscrição do Sacador/avalista inválidos (CPF/CGC)";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "Sacador/avalista não informado";
                            break;
                    }
                }
                else if (codigoRetorno == "03")
                {
                    // These are the rejection motives for "03". Trace: ("03", "09", 99) gives "03
                    // - Entrada Rejeitada - Nosso número duplicado".
                    switch (codigoMotivo)
                    {
                        case "02":
                            descricaoMotivoRetorno = "Código do registro detalhe inválido";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Código da ocorrência inválida";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitida para a carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código de ocorrência não numérico";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Agência/conta/Digito - |Inválido";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Nosso número duplicado";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Carteira inválida";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de vencimento inválida";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento fora do prazo de operação";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Valor do Título inválido";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título inválida";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Espécie não permitida para a carteira";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data de emissão inválida";
                            break;
                        case "38":
                            descricaoMotivoRetorno = "Prazo para protesto inválido";
                            break;
                        case "44":
                            descricaoMotivoRetorno = "Agência Beneficiário não prevista";
                            break;
                        case "50":
                            descricaoMotivoRetorno = "CEP irregular - Banco Correspondente";
                            break;
                        case "63":
                            descricaoMotivoRetorno = "Entrada para Título já cadastrado";
                            break;
                    }
                }
                else if (codigoRetorno == "09")
                {
                    // Only "10", a write-off commanded by the client, is known under "09".
                    switch (codigoMotivo)
                    {
                        case "10":
                            descricaoMotivoRetorno = "Baixa comandada pelo cliente";
                            break;
                    }
                }
                else if (codigoRetorno == "10")
                {
                    // Under "10" bank 99 lists "00", "14" and "15". Unlike bank 84, here "15"
                    // means an excluded title and "16" has no text.
                    switch (codigoMotivo)
                    {
                        case "00":
                            descricaoMotivoRetorno = "Baixa Comandada";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Título Protestado";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Título excluído";
                            break;
                    }
                }
                else if (codigoRetorno == "19")
                {
                    // This is the only table keyed by codigoMotivoProtesto instead of
                    // codigoMotivo: "A" means accepted and "D" disregarded. A null or other value
                    // matches no label. It is reached only when codigoMotivo is also non-empty,
                    // because the caller skips this method otherwise.
                    switch (codigoMotivoProtesto)
                    {
                        case "A":
                            descricaoMotivoRetorno = "Aceito";
                            break;
                        case "D":
                            descricaoMotivoRetorno = "Desprezado";
                            break;
                    }
                }
                else if (codigoRetorno == "24")
                {
                    // Only "48", an invalid CEP, is known under "24".
                    switch (codigoMotivo)
                    {
                        case "48":
                            descricaoMotivoRetorno = "CEP inválido";
                            break;
                    }
                }
                else if (codigoRetorno == "27")
                {
                    // These are the rejected write-off motives for "27", including a title whose
                    // payment is tied to another operation ("85").
                    switch (codigoMotivo)
                    {
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitido para a carteira";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Agência/Conta/dígito inválidos";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Carteira inválida";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Carteira/Agência/Conta/nosso número inválidos";
                            break;
                        case "40":
                            descricaoMotivoRetorno = "Título com ordem de protesto emitido";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Código para baixa/devolução via TeleUniprime inválido";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "Movimento para Título não cadastrado";
                            break;
                        case "77":
                            descricaoMotivoRetorno = "Transferência para desconto não permitido para a carteira";
                            break;
                        case "85":
                            descricaoMotivoRetorno = "Título com pagamento vinculado";
                            break;
                    }
                }
                else if (codigoRetorno == "28")
                {
                    // Three fee or cost motives exist for "28": suspension tariff, protest tariff
                    // and protest costs.
                    switch (codigoMotivo)
                    {
                        case "03":
                            descricaoMotivoRetorno = "Tarifa de sustação";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Tarifa de protesto";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Custas de protesto";
                            break;
                    }
                }
                else if (codigoRetorno == "30")
                {
                    // These are the rejected-change motives for "30". "15" flags incompatible
                    // collection characteristics, a key that bank 84's table lacks.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "Código do Banco inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitido para a carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código da ocorrência não numérico";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Característica da cobrança imcopátivel";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de vencimento inválido";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de vencimento anterior a data de emissão";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento fora do prazo de operação";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data de emissão Inválida";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "Valor do desconto maior/igual ao valor do Título";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "Desconto a conceder não confere";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "Concessão de desconto já existente (Desconto anterior)";
                            break;
                        case "33":
                            descricaoMotivoRetorno = "Valor do abatimento inválido";
                            break;
                        case "34":
                            descricaoMotivoRetorno = "Valor do abatimento maior/igual ao valor do Título";
                            break;
                        case "38":
                            descricaoMotivoRetorno = "Prazo para protesto inválido";
                            break;
                        case "39":
                            descricaoMotivoRetorno = "Pedido de protesto não permitido para o Título";
                            break;
                        case "40":
                            descricaoMotivoRetorno = "Título com ordem de protesto emitido";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Código para baixa/devolução inválido";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "Movimento para Título não cadastrado";
                            break;
                        case "85":
                            descricaoMotivoRetorno = "Título com Pagamento Vinculado";
                            break;
                    }
                }
                else if (codigoRetorno == "32")
                {
                    // These are the rejected-instruction motives for "32", the largest of bank
                    // 99's tables. Keys "01" to "86" have gaps.
                    switch (codigoMotivo)
                    {
                        case "01":
                            descricaoMotivoRetorno = "Código do Banco inválido";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Código do registro detalhe inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de ocorrência não permitido para a carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código de ocorrência não numérico";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Agência/Conta/dígito inválidos";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso número inválido";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Carteira inválida";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de vencimento inválida";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de vencimento anterior a data de emissão";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento fora do prazo de operação";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Valor do título inválido";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título inválida";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Espécie não permitida para a carteira";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data de emissão inválida";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "Código de desconto via TeleUniprime inválido";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "Valor do desconto maior/igual ao valor do Título";
                            break;
                        case "30":
                            descricaoMotivoRetorno = "Desconto a conceder não confere";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "Concessão de desconto - Já existe desconto anterior";
                            break;
                        case "33":
                            descricaoMotivoRetorno = "Valor do abatimento inválido";
                            break;
                        case "34":
                            descricaoMotivoRetorno = "Valor do abatimento maior/igual ao valor do Título";
                            break;
                        case "36":
                            descricaoMotivoRetorno = "Concessão abatimento - Já existe abatimento anterior";
                            break;
                        case "38":
                            descricaoMotivoRetorno = "Prazo para protesto inválido";
                            break;
                        case "39":
                            descricaoMotivoRetorno = "Pedido de protesto não permitido para o Título";
                            break;
                        case "40":
                            descricaoMotivoRetorno = "Título com ordem de protesto emitido";
                            break;
                        case "41":
                            descricaoMotivoRetorno = "Pedido cancelamento/sustação para Título sem instrução de protesto";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Código para baixa/devolução inválido";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "Nome do Pagador não informado";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo/número de inscrição do Pagador inválidos";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "Endereço do Pagador não informado";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "CEP Inválido";
                            break;
                        case "50":
                            descricaoMotivoRetorno = "CEP referente a um Banco correspondente";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Tipo de inscrição do sacador avalista inválidos";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "Movimento para Título não cadastrado";
                            break;
                        case "85":
                            descricaoMotivoRetorno = "Título com pagamento vinculado";
                            break;
                        case "86":
                            descricaoMotivoRetorno = "Seu número inválido";
                            break;
                    }

                }
            }
            #endregion

            #region DEMAIS BANCOS
            else
            {
                // Every bank number not handled above ends up here, including 748, 756, 136 and
                // any unknown number. The four return codes share one rejection table. Its switch
                // key is the value returned by FormatHelper.RemoveZerosDireita for the motive, not
                // the raw motive, so the case labels must match what that helper returns.
                if (codigoRetorno == "02" || codigoRetorno == "03" || codigoRetorno == "26" || codigoRetorno == "30")
                {
                    // The table mixes rejection motives "01" to "86" with e-mail or SMS notices
                    // "87" to "95". A few entries choose their wording by bank number through
                    // conditional expressions.
                    switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                    {
                        case "01":
                            descricaoMotivoRetorno = "Código do Banco Inválido";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Código do Registro Detalhe Inválido";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Código do Segmento Inválido";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Código de Movimento não Permitido para Carteira";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Código de Movimento Inválido";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Tipo / Número de Inscrição do Cedente Inválidos";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Agência / Conta / DV Inválido";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Nosso Número Inválido";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Nosso Número Duplicado";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Carteira Inválida";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "Forma de Cadastramento do Título Inválido";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "Tipo de Documento Inválido";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Identificação da Emissão do Bloqueto Inválida";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Identificação da Distribuição do Bloqueto Inválida";
                            break;
                        case "15":
                            // Bank 136 reads "15" as a due date less than five working days away
                            // for a print run. Every other bank in this region gets the
                            // incompatible-characteristics text.
                            descricaoMotivoRetorno = (numeroBanco == 136) ? "Data de Vencimento inferior a 5 dias uteis para remessa gráfica" : "Características da Cobrança Incompatíveis";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Data de Vencimento Inválida";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Data de Vencimento Anterior a Data de Emissão";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Vencimento Fora do Prazo de Operação";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "Título a Cargo de Bancos Correspondentes com Vencimento Inferior a XX Dias";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Valor do Título Inválido";
                            break;
                        case "21":
                            descricaoMotivoRetorno = "Espécie do Título Inválida";
                            break;
                        case "22":
                            descricaoMotivoRetorno = "Espécie do Título não Permitida para a Carteira";
                            break;
                        case "23":
                            descricaoMotivoRetorno = "Aceite Inválido";
                            break;
                        case "24":
                            descricaoMotivoRetorno = "Data da Emissão Inválida";
                            break;
                        case "25":
                            descricaoMotivoRetorno = "Data da Emissão Posterior a Data de Entrada";
                            break;
                        case "26":
                            descricaoMotivoRetorno = "Código de Juros de Mora Inválido";
                            break;
                        case "27":
                            descricaoMotivoRetorno = "Valor / Taxa de Juros de Mora Inválido";
                            break;
                        case "28":
                            descricaoMotivoRetorno = "Código do Desconto Inválido";
                            break;
                        case "29":
                            descricaoMotivoRetorno = "Valor do Desconto Maior ou Igual ao Valor do Título";
                            break;
                        case "30":
                            // Bank 136 again overrides a single key: for it "30" means the data
                            // change was rejected, while other banks see a discount that does not
                            // match.
                            descricaoMotivoRetorno = (numeroBanco == 136) ? "Alteração de Dados Rejeitada" : "Desconto a Conceder não Confere";
                            break;
                        case "31":
                            descricaoMotivoRetorno = "Concessão de Desconto -Já Existe Desconto Anterior";
                            break;
                        case "32":
                            descricaoMotivoRetorno = "Valor do IOF Inválido";
                            break;
                        case "33":
                            descricaoMotivoRetorno = "Valor do Abatimento Inválido";
                            break;
                        case "34":
                            descricaoMotivoRetorno = "Valor do Abatimento Maior ou Igual ao Valor do Título";
                            break;
                        case "35":
                            descricaoMotivoRetorno = "Valor a Conceder não Confere";
                            break;
                        case "36":
                            descricaoMotivoRetorno = "Concessão de Abatimento -Já Existe Abatimento Anterior";
                            break;
                        case "37":
                            descricaoMotivoRetorno = "Código para Protesto Inválido";
                            break;
                        case "38":
                            // Bank 748 adds negativation to the protest-deadline wording. Other
                            // banks, 756 included, get the plain text.
                            descricaoMotivoRetorno = (numeroBanco == 748) ? "Prazo para protesto/negativação inválido" : "Prazo para Protesto Inválido";
                            break;
                        case "39":
                            // Here 756 is the special case rather than 748, and 748 gets the plain
                            // protest text.
                            descricaoMotivoRetorno = (numeroBanco == 756) ? "Pedido de Protesto/Negativação Não Permitido para o Título" : "Pedido de Protesto não Permitido para o Título";
                            break;
                        case "40":
                            // This is a nested conditional: 748 is tested first, then 756, then
                            // the default, so each bank receives exactly one of the three
                            // variants.
                            descricaoMotivoRetorno = (numeroBanco == 748) ? "Título com ordem de protesto/pedido de negativação emitido" : (numeroBanco == 756)
                                                        ? "Título com Ordem de Protesto/Negativação Emitida" : "Título com Ordem de Protesto Emitida";
                            break;
                        case "41":
                            // This is the same three-way choice as "40", for a cancel or suspend
                            // request on a title without a protest or negativation instruction.
                            // The 748 and 756 texts list the two terms in opposite order.
                            descricaoMotivoRetorno = (numeroBanco == 748)
                                                        ? "Pedido de Cancelamento/Sustação para Títulos sem Instrução de Protesto/Negativação"
                                                        : (numeroBanco == 756) ? "Pedido de Cancelamento/Sustação para Títulos sem Instrução de Negativação/Protesto"
                                                        : "Pedido de Cancelamento/ Sustação para Títulos sem Instrução de Protesto";
                            break;
                        case "42":
                            descricaoMotivoRetorno = "Código para Baixa/ Devolução Inválido";
                            break;
                        case "43":
                            descricaoMotivoRetorno = "Prazo para Baixa/ Devolução Inválido";
                            break;
                        case "44":
                            descricaoMotivoRetorno = "Código da Moeda Inválido";
                            break;
                        case "45":
                            descricaoMotivoRetorno = "Nome do Sacado não Informado";
                            break;
                        case "46":
                            descricaoMotivoRetorno = "Tipo / Número de Inscrição do Sacado Inválidos";
                            break;
                        case "47":
                            descricaoMotivoRetorno = "Endereço do Sacado não Informado";
                            break;
                        case "48":
                            descricaoMotivoRetorno = "CEP Inválido";
                            break;
                        case "49":
                            descricaoMotivoRetorno = "CEP sem Praça de Cobrança(Não Localizado)";
                            break;
                        case "50":
                            descricaoMotivoRetorno = "CEP Referente a um Banco Correspondente";
                            break;
                        case "51":
                            descricaoMotivoRetorno = "CEP incompatível com a Unidade da Federação";
                            break;
                        case "52":
                            descricaoMotivoRetorno = "Unidade da Federação Inválida";
                            break;
                        case "53":
                            descricaoMotivoRetorno = "Tipo / Número de Inscrição do Sacador / Avalista Inválidos";
                            break;
                        case "54":
                            descricaoMotivoRetorno = "Sacador / Avalista não Informado";
                            break;
                        case "55":
                            descricaoMotivoRetorno = "Nosso número no Banco Correspondente não Informado";
                            break;
                        case "56":
                            descricaoMotivoRetorno = "Código do Banco Correspondente não Informado";
                            break;
                        case "57":
                            descricaoMotivoRetorno = "Código da Multa Inválido";
                            break;
                        case "58":
                            descricaoMotivoRetorno = "Data da Multa Inválida";
                            break;
                        case "59":
                            descricaoMotivoRetorno = "Valor / Percentual da Multa Inválido";
                            break;
                        case "60":
                            descricaoMotivoRetorno = "Movimento para Título não Cadastrado";
                            break;
                        case "61":
                            descricaoMotivoRetorno = "Alteração da Agência Cobradora / DV Inválida";
                            break;
                        case "62":
                            descricaoMotivoRetorno = "Tipo de Impressão Inválido";
                            break;
                        case "63":
                            descricaoMotivoRetorno = "Entrada para Título já Cadastrado";
                            break;
                        case "64":
                            descricaoMotivoRetorno = "Número da Linha Inválido";
                            break;
                        case "65":
                            descricaoMotivoRetorno = "Código do Banco para Débito Inválido";
                            break;
                        case "66":
                            descricaoMotivoRetorno = "Agência / Conta / DV para Débito Inválido";
                            break;
                        case "67":
                            descricaoMotivoRetorno = "Dados para Débito incompatível com a Identificação da Emissão do Bloqueto";
                            break;
                        case "68":
                            descricaoMotivoRetorno = "Débito Automático Agendado";
                            break;
                        case "69":
                            descricaoMotivoRetorno = "Débito não Agendado -Erro nos Dados da Remessa";
                            break;
                        case "70":
                            descricaoMotivoRetorno = "Débito não Agendado -Sacado não Consta do Cadastro de Autorizante";
                            break;
                        case "71":
                            descricaoMotivoRetorno = "Débito não Agendado -Cedente não Autorizado pelo Sacado";
                            break;
                        case "72":
                            descricaoMotivoRetorno = "Débito não Agendado -Cedente não Participa da Modalidade Débito Automático";
                            break;
                        case "73":
                            descricaoMotivoRetorno = "Débito não Agendado -Código de Moeda diferente de Real(R$)";
                            break;
                        case "74":
                            descricaoMotivoRetorno = "Débito não Agendado -Data Vencimento Inválida";
                            break;
                        case "75":
                            descricaoMotivoRetorno = "Débito não Agendado, Conforme seu Pedido, Título não Registrado";
                            break;
                        case "76":
                            descricaoMotivoRetorno = "Débito não Agendado, Tipo/ Num.Inscrição do Debitado, Inválido";
                            break;
                        case "77":
                            descricaoMotivoRetorno = "Transferência para Desconto não Permitida para a Carteira do Título";
                            break;
                        case "78":
                            descricaoMotivoRetorno = "Data Inferior ou Igual ao Vencimento para Débito Automático";
                            break;
                        case "79":
                            descricaoMotivoRetorno = "Data Juros de Mora Inválido";
                            break;
                        case "80":
                            descricaoMotivoRetorno = "Data do Desconto Inválida";
                            break;
                        case "81":
                            descricaoMotivoRetorno = "Tentativas de Débito Esgotadas - Baixado";
                            break;
                        case "82":
                            descricaoMotivoRetorno = "Tentativas de Débito Esgotadas - Pendente";
                            break;
                        case "83":
                            descricaoMotivoRetorno = "Limite Excedido";
                            break;
                        case "84":
                            descricaoMotivoRetorno = "Número Autorização Inexistente";
                            break;
                        case "85":
                            descricaoMotivoRetorno = "Título com Pagamento Vinculado";
                            break;
                        case "86":
                            descricaoMotivoRetorno = "Seu Número Inválido";
                            break;
                        case "87":
                            descricaoMotivoRetorno = "e - mail / SMS enviado";
                            break;
                        case "88":
                            descricaoMotivoRetorno = "e - mail Lido";
                            break;
                        case "89":
                            descricaoMotivoRetorno = "e - mail / SMS devolvido - endereço de e-mail ou número do celular incorreto";
                            break;
                        case "90":
                            descricaoMotivoRetorno = "e - mail devolvido - caixa postal cheia";
                            break;
                        case "91":
                            descricaoMotivoRetorno = "e - mail / número do celular do sacado não informado";
                            break;
                        case "92":
                            descricaoMotivoRetorno = "Sacado optante por Bloqueto Eletrônico - E-mail não enviado";
                            break;
                        case "93":
                            descricaoMotivoRetorno = "Código para emissão de bloqueto não permite envio de E-mail";
                            break;
                        case "94":
                            descricaoMotivoRetorno = "Código da Carteira inválido para envio e-mail.";
                            break;
                        case "95":
                            descricaoMotivoRetorno = "Contrato não permite o envio de e-mail";
                            break;
                    }
                }
                else if (codigoRetorno == "28")
                {
                    // Fee motives for "28" apply to every bank in this region. "S4" and "S5" fill
                    // the text only for 748, so other banks leave it empty for those keys unless a
                    // later switch matches.
                    switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                    {
                        case "01":
                            descricaoMotivoRetorno = "Tarifa de Extrato de Posição";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Tarifa de Manutenção de Título Vencido";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Tarifa de Sustação";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Tarifa de Protesto";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Tarifa de Outras Instruções";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Tarifa de Outras Ocorrências";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Tarifa de Envio de Duplicata ao Sacado";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Custas de Protesto";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Custas de Sustação de Protesto";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Custas de Cartório Distribuidor";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "Custas de Edital";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "Tarifa Sobre Devolução de Título Vencido";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Tarifa Sobre Registro Cobrada na Baixa / Liquidação";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Tarifa Sobre Reapresentação Automática";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Tarifa Sobre Rateio de Crédito";
                            break;
                        case "16":
                            descricaoMotivoRetorno = "Tarifa Sobre Informações Via Fax";
                            break;
                        case "17":
                            descricaoMotivoRetorno = "Tarifa Sobre Prorrogação de Vencimento";
                            break;
                        case "18":
                            descricaoMotivoRetorno = "Tarifa Sobre Alteração de Abatimento/ Desconto";
                            break;
                        case "19":
                            descricaoMotivoRetorno = "Tarifa Sobre Arquivo mensal(Em Ser)";
                            break;
                        case "20":
                            descricaoMotivoRetorno = "Tarifa Sobre Emissão de Bloqueto Pré - Emitido pelo Banco";
                            break;
                        case "S4":
                            if (numeroBanco == 748)
                                descricaoMotivoRetorno = "Tarifa de Inclusão Negativação";
                            break;
                        case "S5":
                            if (numeroBanco == 748)
                                descricaoMotivoRetorno = "Tarifa de Exclusão Negativação";
                            break;
                    }
                }
                else if (codigoRetorno == "06" || codigoRetorno == "09" || codigoRetorno == "17")
                {
                    // These are the liquidation and write-off channel motives shared by "06", "09"
                    // and "17". The same keys under other return codes go only through the later
                    // switches.
                    switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                    {
                        case "01":
                            descricaoMotivoRetorno = "Por Saldo";
                            break;
                        case "02":
                            descricaoMotivoRetorno = "Por Conta";
                            break;
                        case "03":
                            descricaoMotivoRetorno = "Liquidação no Guichê de Caixa em Dinheiro";
                            break;
                        case "04":
                            descricaoMotivoRetorno = "Compensação Eletrônica";
                            break;
                        case "05":
                            descricaoMotivoRetorno = "Compensação Convencional";
                            break;
                        case "06":
                            descricaoMotivoRetorno = "Por Meio Eletrônico";
                            break;
                        case "07":
                            descricaoMotivoRetorno = "Após Feriado Local";
                            break;
                        case "08":
                            descricaoMotivoRetorno = "Em Cartório";
                            break;
                        case "09":
                            descricaoMotivoRetorno = "Comandada Banco";
                            break;
                        case "10":
                            descricaoMotivoRetorno = "Comandada Cliente Arquivo";
                            break;
                        case "11":
                            descricaoMotivoRetorno = "Comandada Cliente On-line";
                            break;
                        case "12":
                            descricaoMotivoRetorno = "Decurso Prazo - Cliente";
                            break;
                        case "13":
                            descricaoMotivoRetorno = "Decurso Prazo - Banco";
                            break;
                        case "14":
                            descricaoMotivoRetorno = "Protestado";
                            break;
                        case "15":
                            descricaoMotivoRetorno = "Título Excluído";
                            break;
                    }
                }

                #region Extras
                // Runs for every return code in this region, after any code-specific table, with
                // the same helper-processed key. A key matched here replaces whatever the earlier
                // switch wrote, so keys "30" to "37" end up with the liquidation-channel texts
                // whatever the return code. Keys not listed fall to the default branch, which
                // alone reaches the bank-specific tables.
                switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                {
                    case "30":
                        descricaoMotivoRetorno = "Liquidação no Guichê de Caixa em Cheque";
                        break;
                    case "31":
                        descricaoMotivoRetorno = "Liquidação em banco correspondente";
                        break;
                    case "32":
                        descricaoMotivoRetorno = "Liquidação Terminal de Auto - Atendimento";
                        break;
                    case "33":
                        descricaoMotivoRetorno = "Liquidação na Internet(Home banking)";
                        break;
                    case "34":
                        descricaoMotivoRetorno = "Liquidado Office Banking";
                        break;
                    case "35":
                        descricaoMotivoRetorno = "Liquidado Correspondente em Dinheiro";
                        break;
                    case "36":
                        descricaoMotivoRetorno = "Liquidado Correspondente em Cheque";
                        break;
                    case "37":
                        descricaoMotivoRetorno = "Liquidado por meio de Central de Atendimento(Telefone)";
                        break;
                    // Keys "96" to "99" do not appear in the shared rejection table, which stops
                    // at "95", so for them this switch is the only source of text.
                    case "96":
                        descricaoMotivoRetorno = "Número de contrato inválido";
                        break;
                    case "97":
                        descricaoMotivoRetorno = "Rejeição da alteração do prazo limite de recebimento(a data deve ser informada no campo 28.3.p)";
                        break;
                    case "98":
                        descricaoMotivoRetorno = "Rejeição de dispensa de prazo limite de recebimento";
                        break;
                    case "99":
                        descricaoMotivoRetorno = "Rejeição da alteração do número do título dado pelo cedente";
                        break;
                    // Letter keys "A1" to "A9" and "B1" are checked for every bank in the region,
                    // before the bank-specific tables, so a bank table cannot give these keys
                    // another meaning.
                    case "A1":
                        descricaoMotivoRetorno = "Rejeição da alteração do número controle do participante";
                        break;
                    case "A2":
                        descricaoMotivoRetorno = "Rejeição da alteração dos dados do sacado";
                        break;
                    case "A3":
                        descricaoMotivoRetorno = "Rejeição da alteração dos dados do sacador / avalista";
                        break;
                    case "A4":
                        descricaoMotivoRetorno = "Sacado DDA";
                        break;
                    case "A5":
                        descricaoMotivoRetorno = "Registro Rejeitado – Título já Liquidado";
                        break;
                    case "A6":
                        descricaoMotivoRetorno = "Código do Convenente Inválido ou Encerrado";
                        break;
                    case "A7":
                        descricaoMotivoRetorno = "Título já se encontra na situação Pretendida";
                        break;
                    case "A8":
                        descricaoMotivoRetorno = "Valor do Abatimento inválido para cancelamento";
                        break;
                    case "A9":
                        descricaoMotivoRetorno = "Não autoriza pagamento parcial";
                        break;
                    case "B1":
                        descricaoMotivoRetorno = "Autoriza recebimento parcial";
                        break;
                    default:
                        // Reached only when the key matches none of the labels above. Only banks
                        // 748 and 136 have tables here. For any other bank the text from the
                        // earlier code-specific switch is kept unchanged.
                        switch (numeroBanco)
                        {
                            #region 748
                            // Bank 748's table ignores the return code: a key such as "C6" gives
                            // the same text under any return. Its labels start at "B4", after the
                            // shared labels end at "B1", so none of them is shadowed by the switch
                            // above.
                            case 748:
                                // Keys are two characters, mixing letters and digits, and letter
                                // case matters, so "c6" is not found. A key absent here leaves
                                // whatever the code-specific switch set.
                                switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                                {
                                    case "B4":
                                         descricaoMotivoRetorno = "Tipo de moeda inválido";
                                         break;
                                    case "B5":
                                         descricaoMotivoRetorno = "Tipo de desconto/juros inválido";
                                         break;
                                    case "B6":
                                         descricaoMotivoRetorno = "Mensagem padrão não cadastrada";
                                         break;
                                    case "B7":
                                         descricaoMotivoRetorno = "Seu número inválido";
                                         break;
                                    case "B8":
                                         descricaoMotivoRetorno = "Percentual de multa inválido";
                                        break;
                                    case "B9":
                                         descricaoMotivoRetorno = "Valor ou percentual de juros inválido";
                                        break;
                                    case "C1":
                                         descricaoMotivoRetorno = "Data limite para concessão de desconto inválida";
                                         break;
                                     case "C2":
                                          descricaoMotivoRetorno = "Aceite do título inválido";
                                        break;
                                     case "C3":
                                         descricaoMotivoRetorno = "Campo alterado na instrução '31 - alteração de outros dados' inválido";
                                        break;
                                     case "C4":
                                         descricaoMotivoRetorno = "Título ainda não confirmado pela centralizadora";
                                         break;
                                     case "C5":
                                         descricaoMotivoRetorno = "Título rejeitado pela centralizadora";
                                         break;
                                     case "C6":
                                         descricaoMotivoRetorno = "Título já liquidado";
                                         break;
                                     case "C7":
                                         descricaoMotivoRetorno = "Título já baixado";
                                         break;
                                     case "C8":
                                         descricaoMotivoRetorno = "Existe mesma instrução pendente de confirmação para este título";
                                         break;
                                     case "C9":
                                         descricaoMotivoRetorno = "Instrução prévia de concessão de abatimento não existe ou não confirmada";
                                         break;
                                     case "D1":
                                         descricaoMotivoRetorno = "Título dentro do prazo de vencimento (em dia)";
                                         break;
                                     case "D2":
                                         descricaoMotivoRetorno = "Espécie de documento não permite protesto/negativação de título";
                                         break;
                                     case "D3":
                                         descricaoMotivoRetorno = "Título possui instrução de baixa pendente de confirmação";
                                         break;
                                     case "D4":
                                         descricaoMotivoRetorno = "Quantidade de mensagens padrão excede o limite permitido";
                                         break;
                                     case "D5":
                                         descricaoMotivoRetorno = "Quantidade inválida no pedido de bloquetos pré-impressos da cobrança sem registro";
                                         break;
                                     case "D6":
                                         descricaoMotivoRetorno = "Tipo de impressão inválida para cobrança sem registro";
                                         break;
                                     case "D7":
                                         descricaoMotivoRetorno = "Cidade ou Estado do sacado não informado";
                                         break;
                                     case "E2":
                                         descricaoMotivoRetorno = "Registro complementar ao cadastro do título da cobrança com e sem registro não cadastrado";
                                         break;
                                     case "E3":
                                         descricaoMotivoRetorno = "Tipo de postagem inválido, defirente de S, N e branco";
                                         break;
                                     case "E4":
                                         descricaoMotivoRetorno = "Pedido de bloquetos pré-impressos";
                                         break;
                                     case "E5":
                                         descricaoMotivoRetorno = "Confirmação/rejeição para pedidos de bloquetos não cadastrado";
                                         break;
                                     case "E6":
                                         descricaoMotivoRetorno = "Sacador/avalista não cadastrado";
                                         break;
                                     case "E7":
                                         descricaoMotivoRetorno = "Informação para atualização do valor do título para protesto inválido";
                                         break;
                                     case "E8":
                                         descricaoMotivoRetorno = "Tipo de impressão inválido, diferente de A, B e branco";
                                         break;
                                     case "E9":
                                         descricaoMotivoRetorno = "Código do sacado do título divergente com o código da cooperativa de crédito";
                                         break;
                                     case "F1":
                                         descricaoMotivoRetorno = "Liquidado no sistema do cliente";
                                         break;
                                     case "F2":
                                         descricaoMotivoRetorno = "Baixado no sistema do cliente";
                                         break;
                                     case "F3":
                                         descricaoMotivoRetorno = "Instrução inválida, este título está caucionado/descontado";
                                         break;
                                     case "F4":
                                         descricaoMotivoRetorno = "Instrução fixa com caracteres inválidos";
                                         break;
                                     case "F6":
                                         descricaoMotivoRetorno = "Nosso número/número da parcela fora da sequencia - total de parcelas inválido";
                                         break;
                                     case "F7":
                                         descricaoMotivoRetorno = "Falta de comprovante de prestação de serviço";
                                         break;
                                     case "F8":
                                         descricaoMotivoRetorno = "Nome do cedente incompleto/incorreto";
                                         break;
                                     case "F9":
                                         descricaoMotivoRetorno = "CNPJ/CPF incompatível com nome do sacado/sacador avalista";
                                         break;
                                     case "G1":
                                         descricaoMotivoRetorno = "CNPJ/CPF do sacador incompativel com a espécie";
                                         break;
                                     case "G2":
                                         descricaoMotivoRetorno = "Título aceito: sem a assinatura do sacado";
                                         break;
                                     case "G3":
                                         descricaoMotivoRetorno = "Título aceito: rasurado ou rasgado";
                                         break;
                                     case "G4":
                                         descricaoMotivoRetorno = "Título aceito: falta título (cooperativa/ag. cedente deverá enviá-lo)";
                                         break;
                                     case "G5":
                                         descricaoMotivoRetorno = "Praça de pagamento incompatível com o endereço";
                                         break;
                                     case "G6":
                                         descricaoMotivoRetorno = "Título aceito: sem endosso ou cedente irregular";
                                         break;
                                     case "G7":
                                         descricaoMotivoRetorno = "Título aceito: valor por extenso diferente do valor numérico";
                                         break;
                                     case "G8":
                                         descricaoMotivoRetorno = "Saldo maior que o valor do título";
                                         break;
                                     case "G9":
                                         descricaoMotivoRetorno = "Tipo de endosso inválido";
                                         break;
                                     case "H1":
                                         descricaoMotivoRetorno = "Nome do pagador incompleto / Incorreto";
                                         break;
                                     case "H2":
                                         descricaoMotivoRetorno = "Sustação judicial";
                                         break;
                                     case "H3":
                                         descricaoMotivoRetorno = "Pagador não encontrado";
                                         break;
                                     case "H4":
                                         descricaoMotivoRetorno = "Alteração de carteira";
                                         break;
                                     case "H5":
                                         descricaoMotivoRetorno = "Recebimento de liquidação fora da rede Sicredi – VLB Inferior – Via Compensação";
                                         break;
                                     case "H6":
                                         descricaoMotivoRetorno = "Recebimento de liquidação fora da rede Sicredi – VLB Superior – Via Compensação";
                                         break;
                                     case "H7":
                                         descricaoMotivoRetorno = "Espécie de documento necessita beneficiário ou avalista PJ";
                                         break;
                                     case "H8":
                                         descricaoMotivoRetorno = "Recebimento de liquidação fora da rede Sicredi – Contingência Via Compe";
                                         break;
                                     case "H9":
                                         descricaoMotivoRetorno = "Dados do título não conferem com disquete";
                                         break;
                                     case "I1":
                                         descricaoMotivoRetorno = "Pagador e Sacador Avalista são a mesma pessoa";
                                         break;
                                     case "I2":
                                         descricaoMotivoRetorno = "Aguardar um dia útil após o vencimento para protestar";
                                         break;
                                     case "I3":
                                         descricaoMotivoRetorno = "Data do vencimento rasurada";
                                         break;
                                     case "I4":
                                         descricaoMotivoRetorno = "Vencimento – extenso não confere com número";
                                         break;
                                     case "I5":
                                         descricaoMotivoRetorno = "Falta data de vencimento no título";
                                         break;
                                     case "I6":
                                         descricaoMotivoRetorno = "DM/DMI sem comprovante autenticado ou declaração";
                                         break;
                                     case "I7":
                                         descricaoMotivoRetorno = "Comprovante ilegível para conferência e microfilmagem";
                                         break;
                                     case "I8":
                                         descricaoMotivoRetorno = "Nome solicitado não confere com emitente ou pagador";
                                         break;
                                     case "I9":
                                         descricaoMotivoRetorno = "Confirmar se são 2 emitentes. Se sim, indicar os dados dos 2";
                                         break;
                                     case "J1":
                                         descricaoMotivoRetorno = "Endereço do pagador igual ao do pagador ou do portador";
                                         break;
                                     case "J2":
                                         descricaoMotivoRetorno = "Endereço do apresentante incompleto ou não informado";
                                         break;
                                     case "J3":
                                         descricaoMotivoRetorno = "Rua/número inexistente no endereço";
                                         break;
                                     case "J4":
                                         descricaoMotivoRetorno = "Falta endosso do favorecido para o apresentante";
                                         break;
                                     case "J5":
                                         descricaoMotivoRetorno = "Data da emissão rasurada";
                                         break;
                                     case "J6":
                                         descricaoMotivoRetorno = "Falta assinatura do pagador no título";
                                         break;
                                     case "J7":
                                         descricaoMotivoRetorno = "Nome do apresentante não informado/incompleto/incorreto";
                                         break;
                                     case "J8":
                                         descricaoMotivoRetorno = "Erro de preenchimento do titulo";
                                         break;
                                     case "J9":
                                         descricaoMotivoRetorno = "Titulo com direito de regresso vencido";
                                         break;
                                     case "K1":
                                         descricaoMotivoRetorno = "Titulo apresentado em duplicidade";
                                         break;
                                     case "K2":
                                         descricaoMotivoRetorno = "Titulo já protestado";
                                         break;
                                     case "K3":
                                         descricaoMotivoRetorno = "Letra de cambio vencida – falta aceite do pagador";
                                         break;
                                     case "K4":
                                         descricaoMotivoRetorno = "Falta declaração de saldo assinada no título";
                                         break;
                                     case "K5":
                                         descricaoMotivoRetorno = "Contrato de cambio – Falta conta gráfica";
                                         break;
                                     case "K6":
                                         descricaoMotivoRetorno = "Ausência do documento físico";
                                         break;
                                     case "K7":
                                         descricaoMotivoRetorno = "Pagador falecido";
                                         break;
                                     case "K8":
                                         descricaoMotivoRetorno = "Pagador apresentou quitação do título";
                                         break;
                                     case "K9":
                                         descricaoMotivoRetorno = "Título de outra jurisdição territorial";
                                         break;
                                     case "L1":
                                         descricaoMotivoRetorno = "Título com emissão anterior a concordata do pagador";
                                         break;
                                     case "L2":
                                         descricaoMotivoRetorno = "Pagador consta na lista de falência";
                                         break;
                                     case "L3":
                                         descricaoMotivoRetorno = "Apresentante não aceita publicação de edital";
                                         break;
                                     case "L4":
                                         descricaoMotivoRetorno = "Dados do Pagador em Branco ou inválido";
                                         break;
                                     case "L5":
                                         descricaoMotivoRetorno = "Código do Pagador na agência beneficiária está duplicado";
                                         break;
                                     case "L6":
                                         descricaoMotivoRetorno = "Tipo de comando de instrução inválida para beneficiário pessoa física";
                                         break;
                                     case "L7":
                                         descricaoMotivoRetorno = "Não permitido cadastro de boleto com negativação automática e protesto automático simultaneamente";
                                         break;
                                     case "M1":
                                         descricaoMotivoRetorno = "Reconhecimento da dívida pelo pagador";
                                         break;
                                     case "M2":
                                         descricaoMotivoRetorno = "Não reconhecimento da dívida pelo pagador";
                                         break;
                                     case "S1":
                                         descricaoMotivoRetorno = "Rejeitado pela empresa de negativação parceira";
                                         break;
                                     case "X1":
                                         descricaoMotivoRetorno = "Regularização centralizadora – Rede Sicredi";
                                         break;
                                     case "X2":
                                         descricaoMotivoRetorno = "Regularização centralizadora – Compensação";
                                         break;
                                     case "X3":
                                         descricaoMotivoRetorno = "Regularização centralizadora – Banco correspondente";
                                         break;
                                     case "X4":
                                         descricaoMotivoRetorno = "Regularização centralizadora - VLB Inferior - via compensação";
                                         break;
                                     case "X5":
                                         descricaoMotivoRetorno = "Regularização centralizadora - VLB Superior - via compensação";
                                         break;
                                     case "X0":
                                         descricaoMotivoRetorno = "Pago com cheque";
                                         break;
                                     case "X6":
                                         descricaoMotivoRetorno = "Pago com cheque – bloqueado 24 horas";
                                         break;
                                     case "X7":
                                         descricaoMotivoRetorno = "Pago com cheque – bloqueado 48 horas";
                                         break;
                                     case "X8":
                                         descricaoMotivoRetorno = "Pago com cheque – bloqueado 72 horas";
                                         break;
                                     case "X9":
                                         descricaoMotivoRetorno = "Pago com cheque – bloqueado 96 horas";
                                         break;
                                     case "XA":
                                         descricaoMotivoRetorno = "Pago com cheque – bloqueado 120 horas";
                                         break;
                                     case "XB":
                                         descricaoMotivoRetorno = "Pago com cheque – bloqueado 144 horas";
                                         break;
                                }
                                // Ends the 748 branch. C# does not allow one case to fall through
                                // into the next, so the break is needed.
                                break;
                            #endregion

                            #region 136
                            // Bank 136 has two tables. The three-digit one applies only to return
                            // codes "02", "03" and "06", and the letter-prefixed one to any code.
                            // Their keys never coincide, so the second switch cannot replace a
                            // text set by the first.
                            case 136:
                                if (codigoRetorno == "02" || codigoRetorno == "03" || codigoRetorno == "06")
                                {
                                    // Keys "101" to "170" are three characters, so a key of that
                                    // length cannot match the two-character labels of the shared
                                    // tables earlier in the region and reaches this table only
                                    // through the default branch.
                                    switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                                    {
                                        case "101":
                                            descricaoMotivoRetorno = "Data da apresentação inferior à data de vencimento";
                                            break;
                                        case "102":
                                            descricaoMotivoRetorno = "Falta de comprovante da prestação de serviço";
                                            break;
                                        case "103":
                                            descricaoMotivoRetorno = "Nome do sacado incompleto/incorreto";
                                            break;
                                        case "104":
                                            descricaoMotivoRetorno = "Nome do cedente incompleto/incorreto";
                                            break;
                                        case "105":
                                            descricaoMotivoRetorno = "Nome do sacador incompleto/incorreto";
                                            break;
                                        case "106":
                                            descricaoMotivoRetorno = "Endereço do sacado insuficiente";
                                            break;
                                        case "107":
                                            descricaoMotivoRetorno = "CNPJ/CPF do sacado inválido/incorreto";
                                            break;
                                        case "108":
                                            descricaoMotivoRetorno = "CNPJ/CPF incompatível c/ o nome do sacado/sacador/avalista";
                                            break;
                                        case "109":
                                            descricaoMotivoRetorno = "CNPJ/CPF do sacado incompatível com o tipo de documento";
                                            break;
                                        case "110":
                                            descricaoMotivoRetorno = "CNPJ/CPF do sacador incompatível com a espécie";
                                            break;
                                        case "111":
                                            descricaoMotivoRetorno = "Título aceito sem a assinatura do sacado";
                                            break;
                                        case "112":
                                            descricaoMotivoRetorno = "Título aceito rasurado ou rasgado";
                                            break;
                                        case "113":
                                            descricaoMotivoRetorno = "Título aceito – falta título (ag ced: enviar)";
                                            break;
                                        case "114":
                                            descricaoMotivoRetorno = "CEP incorreto";
                                            break;
                                        case "115":
                                            descricaoMotivoRetorno = "Praça de pagamento incompatível com endereço";
                                            break;
                                        case "116":
                                            descricaoMotivoRetorno = "Falta número do título";
                                            break;
                                        case "117":
                                            descricaoMotivoRetorno = "Título sem endosso do cedente ou irregular";
                                            break;
                                        case "118":
                                            descricaoMotivoRetorno = "Falta data de emissão do título";
                                            break;
                                        case "119":
                                            descricaoMotivoRetorno = "Título aceito: valor por extenso diferente do valor por numérico";
                                            break;
                                        case "120":
                                            descricaoMotivoRetorno = "Data de emissão posterior ao vencimento";
                                            break;
                                        case "121":
                                            descricaoMotivoRetorno = "Espécie inválida para protesto";
                                            break;
                                        case "122":
                                            descricaoMotivoRetorno = "CEP do sacado incompatível com a praça de protesto";
                                            break;
                                        case "123":
                                            descricaoMotivoRetorno = "Falta espécie do título";
                                            break;
                                        case "124":
                                            descricaoMotivoRetorno = "Saldo maior que o valor do título";
                                            break;
                                        case "125":
                                            descricaoMotivoRetorno = "Tipo de endosso inválido";
                                            break;
                                        case "126":
                                            descricaoMotivoRetorno = "Devolvido por ordem judicial";
                                            break;
                                        case "127":
                                            descricaoMotivoRetorno = "Dados do título não conferem com disquete";
                                            break;
                                        case "128":
                                            descricaoMotivoRetorno = "Sacado e Sacador/Avalista são a mesma pessoa";
                                            break;
                                        case "129":
                                            descricaoMotivoRetorno = "Corrigir a espécie do título";
                                            break;
                                        case "130":
                                            descricaoMotivoRetorno = "Aguardar um dia útil após o vencimento para protestar";
                                            break;
                                        case "131":
                                            descricaoMotivoRetorno = "Data do vencimento rasurada";
                                            break;
                                        case "132":
                                            descricaoMotivoRetorno = "Vencimento – extenso não confere com número";
                                            break;
                                        case "133":
                                            descricaoMotivoRetorno = "Falta data de vencimento no título";
                                            break;
                                        case "134":
                                            descricaoMotivoRetorno = "DM/DMI sem comprovante autenticado ou declaração";
                                            break;
                                        case "135":
                                            descricaoMotivoRetorno = "Comprovante ilegível para conferência e microfilmagem";
                                            break;
                                        case "136":
                                            descricaoMotivoRetorno = "Nome solicitado não confere com emitente ou sacado";
                                            break;
                                        case "137":
                                            descricaoMotivoRetorno = "Confirmar se são 2 emitentes. Se sim, indicar os dados dos 2";
                                            break;
                                        case "138":
                                            descricaoMotivoRetorno = "Endereço do sacado igual ao do sacador ou do portador";
                                            break;
                                        case "139":
                                            descricaoMotivoRetorno = "Endereço do apresentante incompleto ou não informado";
                                            break;
                                        case "140":
                                            descricaoMotivoRetorno = "Rua/Número inexistente no endereço";
                                            break;
                                        case "141":
                                            descricaoMotivoRetorno = "Informar a qualidade do endosso (M ou T)";
                                            break;
                                        case "142":
                                            descricaoMotivoRetorno = "Falta endosso do favorecido para o apresentante";
                                            break;
                                        case "143":
                                            descricaoMotivoRetorno = "Data da emissão rasurada";
                                            break;
                                        case "144":
                                            descricaoMotivoRetorno = "Protesto de cheque proibido – motivo 20/25/28/30 ou 35";
                                            break;
                                        case "145":
                                            descricaoMotivoRetorno = "Falta assinatura do emitente no cheque";
                                            break;
                                        case "146":
                                            descricaoMotivoRetorno = "Endereço do emitente no cheque igual ao do banco sacado";
                                            break;
                                        case "147":
                                            descricaoMotivoRetorno = "Falta o motivo da devolução no cheque ou motivo ilegível";
                                            break;
                                        case "148":
                                            descricaoMotivoRetorno = "Falta assinatura do sacador no título";
                                            break;
                                        case "149":
                                            descricaoMotivoRetorno = "Nome do apresentante não informado/incompleto/incorreto";
                                            break;
                                        case "150":
                                            descricaoMotivoRetorno = "Erro de preenchimento do título";
                                            break;
                                        case "151":
                                            descricaoMotivoRetorno = "Título com direito de regresso vencido";
                                            break;
                                        case "152":
                                            descricaoMotivoRetorno = "Título apresentado em duplicidade";
                                            break;
                                        case "153":
                                            descricaoMotivoRetorno = "Título já protestado";
                                            break;
                                        case "154":
                                            descricaoMotivoRetorno = "Letra de Câmbio vencida – falta aceite do sacado";
                                            break;
                                        case "155":
                                            descricaoMotivoRetorno = "Título – falta tradução por tradutor público";
                                            break;
                                        case "156":
                                            descricaoMotivoRetorno = "Falta declaração de saldo assinada no título";
                                            break;
                                        case "157":
                                            descricaoMotivoRetorno = "Contrato de Câmbio – falta conta gráfica";
                                            break;
                                        case "158":
                                            descricaoMotivoRetorno = "Ausência do Documento Físico";
                                            break;
                                        case "159":
                                            descricaoMotivoRetorno = "Sacado Falecido";
                                            break;
                                        case "160":
                                            descricaoMotivoRetorno = "Sacado Apresentou Quitação do Título";
                                            break;
                                        case "161":
                                            descricaoMotivoRetorno = "Título de outra jurisdição territorial";
                                            break;
                                        case "162":
                                            descricaoMotivoRetorno = "Título com emissão anterior à concordata do sacado";
                                            break;
                                        case "163":
                                            descricaoMotivoRetorno = "Sacado consta na lista de falência";
                                            break;
                                        case "164":
                                            descricaoMotivoRetorno = "Apresentante não aceita publicação de edital";
                                            break;
                                        case "165":
                                            descricaoMotivoRetorno = "Dados do sacador em branco ou inválido";
                                            break;
                                        case "166":
                                            descricaoMotivoRetorno = "Título sem autorização para protesto por edital";
                                            break;
                                        case "167":
                                            descricaoMotivoRetorno = "Valor divergente entre título e comprovante";
                                            break;
                                        case "168":
                                            descricaoMotivoRetorno = "Condomínio não pode ser protestado para fins falimentares";
                                            break;
                                        case "169":
                                            descricaoMotivoRetorno = "Vedada a intimação por edital para protesto falimentar";
                                            break;
                                        case "170":
                                            descricaoMotivoRetorno = "Dados do Cedente em branco ou inválido";
                                            break;
                                    }
                                }
                                // Runs for every return code, after the three-digit table. Its
                                // labels begin with "C" or "E", so at most one of the two switches
                                // writes the text.
                                switch (Evvavex.Util.FormatHelper.RemoveZerosDireita(codigoMotivo))
                                {
                                    case "C0":
                                        descricaoMotivoRetorno = "Sistema Intermitente – Entre em contato com sua Cooperativa";
                                        break;
                                    case "C1":
                                        descricaoMotivoRetorno = "Situação do título Aberto";
                                        break;
                                    case "C3":
                                        descricaoMotivoRetorno = "Status do Borderô Inválido";
                                        break;
                                    case "C4":
                                        descricaoMotivoRetorno = "Nome do Beneficiário Inválido";
                                        break;
                                    case "C5":
                                        descricaoMotivoRetorno = "Documento Inválido";
                                        break;
                                    case "C6":
                                        descricaoMotivoRetorno = "Instrução não Atualiza Cadastro do Título";
                                        break;
                                    case "C7":
                                        descricaoMotivoRetorno = "Título não registrado na CIP";
                                        break;
                                    case "C8":
                                        descricaoMotivoRetorno = "Situação do Borderô inválida";
                                        break;
                                    case "C9":
                                        descricaoMotivoRetorno = "Título inválido conforme situação CIP";
                                        break;
                                    case "E0":
                                        descricaoMotivoRetorno = "CEP indicado para o endereço do Pagador não compatível com os Correios";
                                        break;
                                    case "E1":
                                        descricaoMotivoRetorno = "Logradouro para o endereço do Pagador não compatível com os Correios, para o CEP indicado";
                                        break;
                                    case "E2":
                                        descricaoMotivoRetorno = "Tipo de logradouro para o endereço do Pagador não compatível com os Correios, para o CEP indicado";
                                        break;
                                    case "E3":
                                        descricaoMotivoRetorno = "Bairro para o endereço do Pagador não compatível com os Correios, para o CEP indicado";
                                        break;
                                    case "E4":
                                        descricaoMotivoRetorno = "Cidade para o endereço do Pagador não compatível com os Correios, para o CEP indicado";
                                        break;
                                    case "E5":
                                        descricaoMotivoRetorno = "UF para o endereço do Pagador não compatível com os Correios, para o CEP indicado";
                                        break;
                                    case "E6":
                                        descricaoMotivoRetorno = "Dados do segmento/registro opcional de endereço do pagador, incompletos no arquivo remessa";
                                        break;
                                    case "E7":
                                        descricaoMotivoRetorno = "Beneficiário não autorizado a enviar boleto por e-mail";
                                        break;
                                    case "E8":
                                        descricaoMotivoRetorno = "ndicativo para pagador receber boleto por e-mail sinalizado, porém sem o endereço do e-mail";
                                        break;
                                    case "E9":
                                        descricaoMotivoRetorno = "Beneficiário não autorizado a enviar títulos para protesto";
                                        break;
                                    // Keys "E10" to "E18" are three characters, unlike "E0" to
                                    // "E9". The key must arrive from the helper in full for these
                                    // labels to match.
                                    case "E10":
                                        descricaoMotivoRetorno = "Instrução 09 – Protestar, usada erroneamente para título a vencer ou ainda dentro do período de Carência de 1 dia do vencimento, referente a liquidação por Compensação";
                                        break;
                                    case "E11":
                                        descricaoMotivoRetorno = "Instrução ‘26 – Protesto Automático’, usada erroneamente para título vencido";
                                        break;
                                    case "E12":
                                        descricaoMotivoRetorno = "Cancelamento de protesto automático não permitido, título não possui configuração de protesto automático";
                                        break;
                                    case "E13":
                                        descricaoMotivoRetorno = "Configuração de Número de Dias para Protesto, foi informado para cancelamento de protesto automático";
                                        break;
                                    case "E14":
                                        descricaoMotivoRetorno = "Configuração de Número de Dias para Protesto, não foi informado para protesto automático";
                                        break;
                                    case "E15":
                                        descricaoMotivoRetorno = "Cancelamento de protesto automático não permitido, para protesto já enviado a cartório";
                                        break;
                                    case "E16":
                                        descricaoMotivoRetorno = "Código para Protesto inválido";
                                        break;
                                    case "E17":
                                        descricaoMotivoRetorno = "Instrução não permitida para título descontado";
                                        break;
                                    case "E18":
                                        descricaoMotivoRetorno = "Configuração de Número de Dias para Protesto, foi informado para opção de não protestar";
                                        break;
                                }
                                // Ends the 136 branch. Other bank numbers match no case in this
                                // switch and add nothing.
                                break;
                            #endregion
                        }
                        // Closes the default branch of the shared switch. Without it the default
                        // section would fall through, which C# rejects.
                        break;
                }
                #endregion
            }
            #endregion

            // Empty when no table matched, which the caller reads as no motive to append.
            return descricaoMotivoRetorno;
        }

        /// <summary>
        /// Passes through to FormataCampo in the class of the same name in the parent namespace.
        /// The full qualification is needed because an unqualified FuncoesHelper inside this class
        /// binds to this class, and the call would then recurse into itself. Padding and alignment
        /// follow whatever that method does.
        /// </summary>
        internal static string FormataCampo(string valor, int tamanho, string caractere, AlinhametoValor alinhamento) => Jalritor.Boleto.FuncoesHelper.FormataCampo(valor, tamanho, caractere, alinhamento);

        /// <summary>
        /// Gives a one-character month code for the current local date. January to September map to
        /// their digit and October to December to a letter, so the code always fits a single
        /// position in a file name.
        /// </summary>
        internal static string MesArquivo()
        {
            // The MM format yields the month as two digits, so the labels compare against "01" to
            // "12". The value comes from DateTime.Now, so the same call returns a different code
            // once the local month changes.
            switch (string.Format("{0:MM}", DateTime.Now))
            {
                case "01":
                    return "1";
                case "02":
                    return "2";
                case "03":
                    return "3";
                case "04":
                    return "4";
                case "05":
                    return "5";
                case "06":
                    return "6";
                case "07":
                    return "7";
                case "08":
                    return "8";
                case "09":
                    return "9";
                case "10":
                    // Months 10, 11 and 12 cannot fit one digit, so they become "O", "N" and "D".
                    // Example: a call on any day of November returns "N", and one in March returns
                    // "3".
                    return "O";
                case "11":
                    return "N";
                case "12":
                    return "D";
                // Reached only if the formatted month is none of the twelve two-digit strings. The
                // caller then gets an empty string instead of a code.
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Writes the text to a file in the web application's Arquivos/Temp folder and returns
        /// where it went. It must run inside an ASP.NET request, because it reads
        /// HttpContext.Current, and the folder must already exist, because FileStream does not
        /// create directories. extensao does not change the file name; it only chooses the form of
        /// the returned path.
        /// </summary>
        internal static string GravarArquivoDisco(string dados, string nomeArquivo, Extencion extensao)
        {
            // Encoding.Default on .NET Framework is the server's ANSI code page. Accented
            // characters in the data are therefore written in that code page rather than UTF-8,
            // and characters it cannot represent are replaced.
            var arquivo = System.Text.Encoding.Default.GetBytes(dados);
            // A relative virtual folder. The same string also prefixes the returned path for
            // non-REM files, so changing it moves both the disk location and what callers receive.
            var localArquivo = "Arquivos/Temp/";
            // MapPath converts the virtual folder into a physical directory on the server for the
            // current request.
            var caminhoTemp = HttpContext.Current.Server.MapPath(localArquivo);
            // The name is appended after a backslash exactly as given, including any extension the
            // caller put in it.
            var nomeArquivoDisco = caminhoTemp + "\\" + nomeArquivo;

            // FileMode.Create replaces an existing file with the same name, so two writes with one
            // name keep only the last content. The using block closes the stream before the path
            // is returned.
            using (var fileStream = new FileStream(nomeArquivoDisco, FileMode.Create, FileAccess.Write))
            {
                // Writes the whole buffer in one call. An empty data string still creates an empty
                // file.
                fileStream.Write(arquivo, 0, arquivo.Length);
            }

            // REM files return the full physical path on the server. Every other extension returns
            // the relative virtual path, Arquivos/Temp/ followed by the name.
            if (extensao == Extencion.REM)
                return nomeArquivoDisco;
            else
                return localArquivo + nomeArquivo;
        }
    }
}
