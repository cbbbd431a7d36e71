/*
 * Turns the two-character reason codes packed into a bank return field into a dictionary that maps
 * each code to its description, with the table chosen by bank number. DescricaoMovimentoRetorno
 * cuts the input into up to five two-character windows. It sends each non-blank window to the
 * private DescricaoMotivoRetorno, which looks the code up in the 341 table, or else in the general
 * CNAB 240 table followed, for bank 237 only, by a small extra table. Codes found in no table come
 * back as an empty pair and are dropped, and when nothing survives the caller still gets one empty
 * entry. No state is kept between calls, and TextoHelper.Substring does all the slicing.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.Boleto.Pagamento.UtilPagamento
{
    /// <summary>
    /// Holds only static lookups with no fields, so the methods need no setup and can be called in
    /// any order; every result is built fresh inside the call that returns it.
    /// </summary>
    public static class FuncoesHelper
    {
        #region DescricaoMotivoRetorno
        /// <summary>
        /// Retorna o Layout a ser utilizado
        /// </summary>
        /// <param name="NumeroBanco"></param>
        /// <returns></returns>
        public static Layout RetornaLayout(int NumeroBanco)
        {
            // Picks the layout from the bank number alone. As the cases stand, bank 237 and every
            // other number, including zero or negative values, come back as Layout.CNAB_240, so a
            // different layout takes effect only for a bank given its own case here.
            switch (NumeroBanco)
            {
                // Bank 237 has an explicit case here, and it also drives the extra lookup at the
                // end of DescricaoMotivoRetorno, which tests the raw number itself rather than
                // going through this method.
                case 237:
                    return Layout.CNAB_240;
                // Reached by every number without its own case, such as 341 or 1, which therefore
                // share CNAB_240 with 237.
                default:
                    return Layout.CNAB_240;
            }
     
        }
        /// <summary>
        /// Retorna a descrição dos motivos de retorno de acordo com o banco
        /// </summary>
        /// <param name="codigoMotivo"></param>
        /// <param name="numeroBanco"></param>
        /// <param name="layout"></param>
        /// <returns></returns>
        public static Dictionary<string,string> DescricaoMovimentoRetorno(string codigoMotivo, int numeroBanco, Layout? layout = null)
        {
            // The nullable parameter lets callers leave the layout out; only then is it derived
            // from the bank number, and a value the caller passes explicitly is kept exactly as
            // given.
            if (layout == null)
                layout = RetornaLayout(numeroBanco);

            // Keys are the two-character codes and values their descriptions; a new dictionary is
            // created on every call, so one call's result is never shared with another's.
            Dictionary<string,string> mostrarDescricaoRetorno = new Dictionary<string, string>();

            // A null or empty input skips the loop entirely and ends in the placeholder entry
            // added below, so neither case ever reaches TextoHelper.Substring.
            if (!String.IsNullOrEmpty(codigoMotivo))
            {
                // Window offsets are i * 2, giving 0, 2, 4, 6 and 8, so only the first ten
                // characters are examined and anything after them is ignored; for bank 341 the
                // input "BDAG      " yields the windows "BD", "AG" and three blank ones.
                for (int i = 0; i < 5; i++) // A leitura do código de motivo retorna até 5 diferentes. (A Posição de cada código tem 2 caracteres)
                {
                    // Only this blank test trims the window: a window of spaces is skipped, but a
                    // half-filled window such as "A " passes and is then looked up untrimmed,
                    // where it matches no case and is dropped by the empty-key check below.
                    if (!string.IsNullOrEmpty(TextoHelper.Substring(codigoMotivo, i * 2, 2).Trim()))
                    {
                        // TextoHelper.Substring is called again with the same offset and length,
                        // so the lookup receives the same two characters the blank test saw,
                        // without trimming; the bank number is what selects the table inside
                        // DescricaoMotivoRetorno.
                        var ObterCampoRetorno = DescricaoMotivoRetorno(TextoHelper.Substring(codigoMotivo, i * 2, 2), numeroBanco);
                        // An unknown code comes back with an empty key and is left out. A known
                        // code is added with Add, which throws ArgumentException when its key is
                        // already present, so an input that repeats a code, such as "BDBD" for
                        // bank 341, fails at the second window instead of producing one entry.
                        if (!string.IsNullOrEmpty(ObterCampoRetorno.Key)) mostrarDescricaoRetorno.Add(ObterCampoRetorno.Key, ObterCampoRetorno.Value);
                    }
                }

            }

            // Guarantees at least one entry: null or empty input, all-blank windows, or codes that
            // match no table all produce a dictionary holding the single pair ("", ""), while any
            // known code suppresses the placeholder.
            if (mostrarDescricaoRetorno.Count == 0) mostrarDescricaoRetorno.Add("", "");

            // For bank 341 and input "BDAG      " the result is {"BD": "Pagamento Agendado", "AG":
            // "Número Do Lote Inválido"}; for bank 237 the same input yields "Inclusão Efetuada
            // com Sucesso" and "Agência/Conta Corrente/DV Inválido" instead, because that bank
            // reads the general table.
            return mostrarDescricaoRetorno;
        }
        /// <summary>
        /// Retorna a descrição do motivo, com base na tabela do respectivo banco
        /// </summary>
        /// <param name="codigoMotivo"></param>
        /// <param name="numeroBanco"></param>
        /// <returns></returns>  
        private static KeyValuePair<string, string> DescricaoMotivoRetorno(string codigoMotivo, int numeroBanco)
        {
            // The empty pair is the not-found sentinel. It survives whenever no case assigns over
            // it, DescricaoMovimentoRetorno drops results whose key is empty, and the bank 237
            // branch below tests Key == "" to learn that the general table found nothing.
            KeyValuePair<string, string> DescricaoMotivo = new KeyValuePair<string, string>("", "");

            // The bank number alone picks the table: 341 gets its own, and every other value, 237
            // included, falls to the general table. The same code can mean different things per
            // bank; for example "AE" is "Data De Pagamento Alterada" for 341 but "Tipo/Número de
            // Inscrição Inválido" elsewhere.
            switch (numeroBanco)
            {
                // Bank 341 never consults the general table, so a code absent here, such as "01",
                // returns the empty pair even though the general table defines it.
                case 341:
                    // Matching uses the ordinal, case-sensitive comparison of a C# string switch,
                    // so "bd" or " B" finds nothing; a null code would also match no case and
                    // leave the sentinel in place.
                    switch (codigoMotivo)
                    {
                        #region Motivos Itau
                        // In this table "00" reads "Pagamento Efetuado", while the general table
                        // gives "Crédito ou Débito Efetivado" for the same code.
                        case "00":
                            DescricaoMotivo = new KeyValuePair<string, string>("00", "Pagamento Efetuado");
                            break;
                        case "AE":
                            DescricaoMotivo = new KeyValuePair<string, string>("AE", "Data De Pagamento Alterada");
                            break;
                        case "AG":
                            DescricaoMotivo = new KeyValuePair<string, string>("AG", "Número Do Lote Inválido");
                            break;
                        case "AH":
                            DescricaoMotivo = new KeyValuePair<string, string>("AH", "Número Sequencial Do Registro No Lote Inválido");
                            break;
                        case "AI":
                            DescricaoMotivo = new KeyValuePair<string, string>("AI", "Produto Demonstrativo De Pagamento Não Contratado");
                            break;
                        case "AJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("AJ", "Tipo De Movimento Inválido");
                            break;
                        case "AL":
                            DescricaoMotivo = new KeyValuePair<string, string>("AL", "Código Do Banco Favorecido Inválido");
                            break;
                        case "AM":
                            DescricaoMotivo = new KeyValuePair<string, string>("AM", "Agência Do Favorecido Inválida");
                            break;
                        case "AN":
                            DescricaoMotivo = new KeyValuePair<string, string>("AN", "Conta Corrente Do Favorecido Inválida");
                            break;
                        case "AO":
                            DescricaoMotivo = new KeyValuePair<string, string>("AO", "Nome Do Favorecido Inválido");
                            break;
                        case "AP":
                            DescricaoMotivo = new KeyValuePair<string, string>("AP", "Data De Pagamento/Data De Validade/Hora De Lançamento/Arrecadação/Apuração Inválida");
                            break;
                        case "AQ":
                            DescricaoMotivo = new KeyValuePair<string, string>("AQ", "Quantidade De Registros Maior Que 999999");
                            break;
                        case "AR":
                            DescricaoMotivo = new KeyValuePair<string, string>("AR", "Valor Arrecadado/Lançamento Inválido");
                            break;
                        // "BC" carries the same text in both tables, one of the few codes whose
                        // meaning does not depend on the bank number.
                        case "BC":
                            DescricaoMotivo = new KeyValuePair<string, string>("BC", "Nosso Número Inválido");
                            break;
                        // "BD" marks a scheduled payment here but a successful inclusion in the
                        // general table, so passing the wrong bank number changes the meaning of
                        // the message, not just its wording.
                        case "BD":
                            DescricaoMotivo = new KeyValuePair<string, string>("BD", "Pagamento Agendado");
                            break;
                        case "BE":
                            DescricaoMotivo = new KeyValuePair<string, string>("BE", "Pagamento Agendado Com Forma Alterada Para Op");
                            break;
                        // "BI" is an invalid document of the favored party here and a borrower's
                        // death in the general table; nothing but the bank number tells the two
                        // apart.
                        case "BI":
                            DescricaoMotivo = new KeyValuePair<string, string>("BI", "Cnpj/Cpf Do Favorecido No Segmento J-52 Ou B Inválido/Documento Favorecido Inválido Pix");
                            break;
                        case "BL":
                            DescricaoMotivo = new KeyValuePair<string, string>("BL", "Valor Da Parcela Inválido");
                            break;
                        case "CD":
                            DescricaoMotivo = new KeyValuePair<string, string>("CD", "Cnpj/Cpf Informado Divergente Do Cadastrado");
                            break;
                        // "CE" is a cancellation here, while the general table uses it for an
                        // invalid free field in the bar code.
                        case "CE":
                            DescricaoMotivo = new KeyValuePair<string, string>("CE", "Pagamento Cancelado");
                            break;
                        case "CF":
                            DescricaoMotivo = new KeyValuePair<string, string>("CF", "Valor Do Documento Inválido/Valor Divergente Do Qr Code");
                            break;
                        case "CG":
                            DescricaoMotivo = new KeyValuePair<string, string>("CG", "Valor Do Abatimento Inválido");
                            break;
                        case "CH":
                            DescricaoMotivo = new KeyValuePair<string, string>("CH", "Valor Do Desconto Inválido");
                            break;
                        // From "CI" on, the codes CI, CK, CL, CM, CN, CO and CP all carry
                        // different descriptions in the two tables; for example "CN" is an
                        // unregistered account here but an invalid other-deductions amount in the
                        // general table.
                        case "CI":
                            DescricaoMotivo = new KeyValuePair<string, string>("CI", "Cnpj/Cpf/Identificador/Inscrição Estadual/Inscrição No Cad/Icms Inválido");
                            break;
                        case "CJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("CJ", "Valor Da Multa Inválido");
                            break;
                        case "CK":
                            DescricaoMotivo = new KeyValuePair<string, string>("CK", "Tipo De Inscrição Inválida");
                            break;
                        case "CL":
                            DescricaoMotivo = new KeyValuePair<string, string>("CL", "Valor Do Inss Inválido");
                            break;
                        case "CM":
                            DescricaoMotivo = new KeyValuePair<string, string>("CM", "Valor Do Cofins Inválido");
                            break;
                        case "CN":
                            DescricaoMotivo = new KeyValuePair<string, string>("CN", "Conta Não Cadastrada");
                            break;
                        case "CO":
                            DescricaoMotivo = new KeyValuePair<string, string>("CO", "Valor De Outras Entidades Inválido");
                            break;
                        case "CP":
                            DescricaoMotivo = new KeyValuePair<string, string>("CP", "Confirmação De Op Cumprida");
                            break;
                        // "CQ", "CR" and "CS" exist only in this table, so for bank 237 or any
                        // other bank they return the empty pair and are dropped from the result.
                        case "CQ":
                            DescricaoMotivo = new KeyValuePair<string, string>("CQ", "Soma Das Faturas Difere Do Pagamento");
                            break;
                        case "CR":
                            DescricaoMotivo = new KeyValuePair<string, string>("CR", "Valor Do Csll Inválido");
                            break;
                        case "CS":
                            DescricaoMotivo = new KeyValuePair<string, string>("CS", "Data De Vencimento Da Fatura Inválida");
                            break;
                        // None of the D-codes, nor the E, F, L, N, P, R, S and X codes further on,
                        // appear in the general table, so they have descriptions only when the
                        // bank number is 341.
                        case "DA":
                            DescricaoMotivo = new KeyValuePair<string, string>("DA", "Número De Depend. Salário Familia Invalido");
                            break;
                        case "DB":
                            DescricaoMotivo = new KeyValuePair<string, string>("DB", "Número De Horas Semanais Inválido");
                            break;
                        case "DC":
                            DescricaoMotivo = new KeyValuePair<string, string>("DC", "Salário De Contribuição Inss Inválido");
                            break;
                        case "DD":
                            DescricaoMotivo = new KeyValuePair<string, string>("DD", "Salário De Contribuição Fgts Inválido");
                            break;
                        case "DE":
                            DescricaoMotivo = new KeyValuePair<string, string>("DE", "Valor Total Dos Proventos Inválido");
                            break;
                        case "DF":
                            DescricaoMotivo = new KeyValuePair<string, string>("DF", "Valor Total Dos Descontos Inválido");
                            break;
                        case "DG":
                            DescricaoMotivo = new KeyValuePair<string, string>("DG", "Valor Líquido Não Numérico");
                            break;
                        case "DH":
                            DescricaoMotivo = new KeyValuePair<string, string>("DH", "Valor Liq. Informado Difere Do Calculado");
                            break;
                        case "DI":
                            DescricaoMotivo = new KeyValuePair<string, string>("DI", "Valor Do Salário-Base Inválido");
                            break;
                        case "DJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("DJ", "Base De Cálculo Irrf Inválida");
                            break;
                        case "DK":
                            DescricaoMotivo = new KeyValuePair<string, string>("DK", "Base De Cálculo Fgts Inválida");
                            break;
                        case "DL":
                            DescricaoMotivo = new KeyValuePair<string, string>("DL", "Forma De Pagamento Incompatível Com Holerite");
                            break;
                        case "DM":
                            DescricaoMotivo = new KeyValuePair<string, string>("DM", "E-Mail Do Favorecido Inválido");
                            break;
                        case "DV":
                            DescricaoMotivo = new KeyValuePair<string, string>("DV", "Doc/Ted Devolvido Pelo Banco Favorecido");
                            break;
                        // Codes mixing a letter and a digit, as in this D0 to D9 run and the E0 to
                        // E4 and X1 to X4 runs below, pass the blank test unchanged, because Trim
                        // removes only white space.
                        case "D0":
                            DescricaoMotivo = new KeyValuePair<string, string>("D0", "Finalidade Do Holerite Inválida");
                            break;
                        case "D1":
                            DescricaoMotivo = new KeyValuePair<string, string>("D1", "Mês De Competencia Do Holerite Inválida");
                            break;
                        case "D2":
                            DescricaoMotivo = new KeyValuePair<string, string>("D2", "Dia Da Competencia Do Holetite Inválida");
                            break;
                        case "D3":
                            DescricaoMotivo = new KeyValuePair<string, string>("D3", "Centro De Custo Inválido");
                            break;
                        case "D4":
                            DescricaoMotivo = new KeyValuePair<string, string>("D4", "Campo Numérico Da Funcional Inválido");
                            break;
                        case "D5":
                            DescricaoMotivo = new KeyValuePair<string, string>("D5", "Data Início De Férias Não Numérica");
                            break;
                        case "D6":
                            DescricaoMotivo = new KeyValuePair<string, string>("D6", "Data Início De Férias Inconsistente");
                            break;
                        case "D7":
                            DescricaoMotivo = new KeyValuePair<string, string>("D7", "Data Fim De Férias Não Numérico");
                            break;
                        case "D8":
                            DescricaoMotivo = new KeyValuePair<string, string>("D8", "Data Fim De Férias Inconsistente");
                            break;
                        case "D9":
                            DescricaoMotivo = new KeyValuePair<string, string>("D9", "Número De Dependentes Ir Inválido");
                            break;
                        case "EM":
                            DescricaoMotivo = new KeyValuePair<string, string>("EM", "Confirmação De Op Emitida");
                            break;
                        case "EX":
                            DescricaoMotivo = new KeyValuePair<string, string>("EX", "Devolução De Op Não Sacada Pelo Favorecido");
                            break;
                        case "E0":
                            DescricaoMotivo = new KeyValuePair<string, string>("E0", "Tipo De Movimento Holerite Inválido");
                            break;
                        case "E1":
                            DescricaoMotivo = new KeyValuePair<string, string>("E1", "Valor 01 Do Holerite/Informe Inválido");
                            break;
                        case "E2":
                            DescricaoMotivo = new KeyValuePair<string, string>("E2", "Valor 02 Do Holerite/Informe Inválido");
                            break;
                        case "E3":
                            DescricaoMotivo = new KeyValuePair<string, string>("E3", "Valor 03 Do Holerite/Informe Inválido");
                            break;
                        case "E4":
                            DescricaoMotivo = new KeyValuePair<string, string>("E4", "Valor 04 Do Holerite/Informe Inválido");
                            break;
                        case "FC":
                            DescricaoMotivo = new KeyValuePair<string, string>("FC", "Pagamento Efetuado Através De Financiamento Compror");
                            break;
                        case "FD":
                            DescricaoMotivo = new KeyValuePair<string, string>("FD", "Pagamento Efetuado Através De Financiamento Descompror");
                            break;
                        // "HA" reads "Erro No Lote" here and "Lote Não Aceito" in the general
                        // table.
                        case "HA":
                            DescricaoMotivo = new KeyValuePair<string, string>("HA", "Erro No Lote");
                            break;
                        // "HM" concerns the file header record here but an unidentified borrower
                        // in the general table.
                        case "HM":
                            DescricaoMotivo = new KeyValuePair<string, string>("HM", "Erro No Registro Header De Arquivo");
                            break;
                        // The I-codes here, IB to IX, share no label with the general table, whose
                        // only I-code is "IA", so each of them has a description only for bank
                        // 341.
                        case "IB":
                            DescricaoMotivo = new KeyValuePair<string, string>("IB", "Valor Do Documento Inválido");
                            break;
                        // "CG" and "IC" share this description, as do "CH" and "ID", and "CJ" and
                        // "IF"; the result dictionary is keyed by code, so both codes of a pair
                        // can appear together without colliding.
                        case "IC":
                            DescricaoMotivo = new KeyValuePair<string, string>("IC", "Valor Do Abatimento Inválido");
                            break;
                        case "ID":
                            DescricaoMotivo = new KeyValuePair<string, string>("ID", "Valor Do Desconto Inválido");
                            break;
                        case "IE":
                            DescricaoMotivo = new KeyValuePair<string, string>("IE", "Valor Da Mora Inválido");
                            break;
                        case "IF":
                            DescricaoMotivo = new KeyValuePair<string, string>("IF", "Valor Da Multa Inválido");
                            break;
                        case "IG":
                            DescricaoMotivo = new KeyValuePair<string, string>("IG", "Valor Da Dedução Inválido");
                            break;
                        case "IH":
                            DescricaoMotivo = new KeyValuePair<string, string>("IH", "Valor Do Acréscimo Inválido");
                            break;
                        case "II":
                            DescricaoMotivo = new KeyValuePair<string, string>("II", "Data De Vencimento Inválida/Qr Code Expirado");
                            break;
                        case "IJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("IJ", "Competência/Período Referência/Parcela Inválida");
                            break;
                        case "IK":
                            DescricaoMotivo = new KeyValuePair<string, string>("IK", "Tributo Não Liquidável Via Sispag Ou Não Conveniado Com Itaú");
                            break;
                        case "IL":
                            DescricaoMotivo = new KeyValuePair<string, string>("IL", "Código De Pagamento/Empresa /Receita Inválido");
                            break;
                        case "IM":
                            DescricaoMotivo = new KeyValuePair<string, string>("IM", "Tipo X Forma Não Compatível");
                            break;
                        // The description ends in a space, and it is returned as written because
                        // nothing in either method trims values.
                        case "IN":
                            DescricaoMotivo = new KeyValuePair<string, string>("IN", "Banco/Agência Não Cadastrados ");
                            break;
                        case "IO":
                            DescricaoMotivo = new KeyValuePair<string, string>("IO", "Dac/Valor/Competência/Identificador Do Lacre Inválido/Identificação Do Qr Code InválidO");
                            break;
                        case "IP":
                            DescricaoMotivo = new KeyValuePair<string, string>("IP", "Dac Do Código De Barras Inválido/Erro Na Validação Do Qr Code");
                            break;
                        case "IQ":
                            DescricaoMotivo = new KeyValuePair<string, string>("IQ", "Dívida Ativa Ou Número De Etiqueta Inválido");
                            break;
                        case "IR":
                            DescricaoMotivo = new KeyValuePair<string, string>("IR", "Pagamento Alterado");
                            break;
                        case "IS":
                            DescricaoMotivo = new KeyValuePair<string, string>("IS", "Concessionária Não Conveniada Com Itaú");
                            break;
                        case "IT":
                            DescricaoMotivo = new KeyValuePair<string, string>("IT", "Valor Do Tributo Inválido");
                            break;
                        case "IU":
                            DescricaoMotivo = new KeyValuePair<string, string>("IU", "Valor Da Receita Bruta Acumulada Inválido");
                            break;
                        case "IV":
                            DescricaoMotivo = new KeyValuePair<string, string>("IV", "Número Do Documento Origem/Referência Inválido");
                            break;
                        case "IX":
                            DescricaoMotivo = new KeyValuePair<string, string>("IX", "Código Do Produto Inválido");
                            break;
                        case "LA":
                            DescricaoMotivo = new KeyValuePair<string, string>("LA", "Data De Pagamento De Um Lote Alterada");
                            break;
                        case "LC":
                            DescricaoMotivo = new KeyValuePair<string, string>("LC", "Lote De Pagamentos Cancelado");
                            break;
                        case "NA":
                            DescricaoMotivo = new KeyValuePair<string, string>("NA", "Pagamento Cancelado Por Falta De Autorização");
                            break;
                        case "NB":
                            DescricaoMotivo = new KeyValuePair<string, string>("NB", "Identificação Do Tributo Inválida");
                            break;
                        case "NC":
                            DescricaoMotivo = new KeyValuePair<string, string>("NC", "Exercício (Ano Base) Inválido");
                            break;
                        case "ND":
                            DescricaoMotivo = new KeyValuePair<string, string>("ND", "Código Renavam Não Encontrado/Inválido");
                            break;
                        case "NE":
                            DescricaoMotivo = new KeyValuePair<string, string>("NE", "Uf Inválida");
                            break;
                        case "NF":
                            DescricaoMotivo = new KeyValuePair<string, string>("NF", "Código Do Município Inválido");
                            break;
                        case "NG":
                            DescricaoMotivo = new KeyValuePair<string, string>("NG", "Placa Inválida");
                            break;
                        case "NH":
                            DescricaoMotivo = new KeyValuePair<string, string>("NH", "Opção/Parcela De Pagamento Inválida");
                            break;
                        case "NI":
                            DescricaoMotivo = new KeyValuePair<string, string>("NI", "Tributo Já Foi Pago Ou Está Vencido");
                            break;
                        case "NR":
                            DescricaoMotivo = new KeyValuePair<string, string>("NR", "Operação Não Realizada");
                            break;
                        case "PD":
                            DescricaoMotivo = new KeyValuePair<string, string>("PD", "Aquisição Confirmada (Equivale A Ocorrência 02 No Layout De Risco Sacado)");
                            break;
                        case "RJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("RJ", "Registro Rejeitado");
                            break;
                        case "RS":
                            DescricaoMotivo = new KeyValuePair<string, string>("RS", "Pagamento Disponível Para Antecipação No Risco Sacado – Modalidade Risco Sacado Pós Autorizado");
                            break;
                        case "SS":
                            DescricaoMotivo = new KeyValuePair<string, string>("SS", "Pagamento Cancelado Por Insuficiência De Saldo/Limite Diário De Pagto Excedido");
                            break;
                        // "TA" has the same wording as in the general table apart from letter
                        // case, so an ordinal comparison of the two descriptions would treat them
                        // as different strings.
                        case "TA":
                            DescricaoMotivo = new KeyValuePair<string, string>("TA", "Lote Não Aceito - Totais Do Lote Com Diferença");
                            break;
                        // "TI" exists only in this table; other banks get the empty pair for it.
                        case "TI":
                            DescricaoMotivo = new KeyValuePair<string, string>("TI", "Titularidade Inválida");
                            break;
                        // The X-codes close this table. Any code not listed here, including the
                        // digit-led codes such as "5A", leaves the sentinel for bank 341, because
                        // the bank 237 extra table is never reached from this branch.
                        case "X1":
                            DescricaoMotivo = new KeyValuePair<string, string>("X1", "Forma Incompatível Com Layout 010");
                            break;
                        case "X2":
                            DescricaoMotivo = new KeyValuePair<string, string>("X2", "Número Da Nota Fiscal Inválido");
                            break;
                        case "X3":
                            DescricaoMotivo = new KeyValuePair<string, string>("X3", "Identificador De Nf/Cnpj Inválido");
                            break;
                        case "X4":
                            DescricaoMotivo = new KeyValuePair<string, string>("X4", "Forma 32 Inválida");
                            // Each section ends in break because C# does not allow one case
                            // section to fall through into the next.
                            break;
                            #endregion Motivos Itau
                    }
                    // Leaves the outer switch at once, so the bank 237 check that follows the
                    // general table is never evaluated for 341.
                    break;
                // Every bank number other than 341 lands here, including 237, zero and numbers
                // with no table of their own, such as 1, which thus receive the general
                // descriptions.
                default:
                    // The general table is tried first for all these banks, so a code present both
                    // here and among the bank 237 extras would take this entry; the two sets as
                    // written do not overlap, since no general code starts with the digit 5.
                    switch (codigoMotivo)
                    {
                        #region Motivos Gerais CNAB 240    
                        // "00" to "03" are the only all-digit codes in this table; the rest are
                        // two letters or a letter followed by a digit.
                        case "00":
                            DescricaoMotivo = new KeyValuePair<string, string>("00", "Crédito ou Débito Efetivado");
                            break;
                        case "01":
                            DescricaoMotivo = new KeyValuePair<string, string>("01", "Insuficiência de Fundos - Débito Não Efetuado");
                            break;
                        case "02":
                            DescricaoMotivo = new KeyValuePair<string, string>("02", "Crédito ou Débito Cancelado pelo Pagador/Credor");
                            break;
                        case "03":
                            DescricaoMotivo = new KeyValuePair<string, string>("03", "Débito Autorizado pela Agência – Efetuado");
                            break;
                        // AA to AD, AF, AK and AT to AZ have no counterpart in the 341 table, so
                        // for bank 341 these codes return the empty pair.
                        case "AA":
                            DescricaoMotivo = new KeyValuePair<string, string>("AA", "Controle Inválido");
                            break;
                        case "AB":
                            DescricaoMotivo = new KeyValuePair<string, string>("AB", "Tipo de Operação Inválido");
                            break;
                        case "AC":
                            DescricaoMotivo = new KeyValuePair<string, string>("AC", "Tipo de Serviço Inválido");
                            break;
                        case "AD":
                            DescricaoMotivo = new KeyValuePair<string, string>("AD", "Forma de Lançamento Inválida");
                            break;
                        case "AE":
                            DescricaoMotivo = new KeyValuePair<string, string>("AE", "Tipo/Número de Inscrição Inválido");
                            break;
                        case "AF":
                            DescricaoMotivo = new KeyValuePair<string, string>("AF", "Código de Convênio Inválido");
                            break;
                        case "AG":
                            DescricaoMotivo = new KeyValuePair<string, string>("AG", "Agência/Conta Corrente/DV Inválido");
                            break;
                        case "AH":
                            DescricaoMotivo = new KeyValuePair<string, string>("AH", "Nº Sequencial do Registro no Lote Inválido");
                            break;
                        case "AI":
                            DescricaoMotivo = new KeyValuePair<string, string>("AI", "Código de Segmento de Detalhe Inválido");
                            break;
                        case "AJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("AJ", "Tipo de Movimento Inválido");
                            break;
                        case "AK":
                            DescricaoMotivo = new KeyValuePair<string, string>("AK", "Código da Câmara de Compensação do Banco Favorecido/Depositário Inválido");
                            break;
                        case "AL":
                            DescricaoMotivo = new KeyValuePair<string, string>("AL", "Código do Banco Favorecido Inoperante nesta data ou Depositário Inválido");
                            break;
                        case "AM":
                            DescricaoMotivo = new KeyValuePair<string, string>("AM", "Agência Mantenedora da Conta Corrente do Favorecido Inválida");
                            break;
                        case "AN":
                            DescricaoMotivo = new KeyValuePair<string, string>("AN", "Conta Corrente/DV do Favorecido Inválido");
                            break;
                        case "AO":
                            DescricaoMotivo = new KeyValuePair<string, string>("AO", "Nome do Favorecido Não Informado");
                            break;
                        case "AP":
                            DescricaoMotivo = new KeyValuePair<string, string>("AP", "Data Lançamento Inválido");
                            break;
                        case "AQ":
                            DescricaoMotivo = new KeyValuePair<string, string>("AQ", "Tipo/Quantidade da Moeda Inválido");
                            break;
                        case "AR":
                            DescricaoMotivo = new KeyValuePair<string, string>("AR", "Valor do Lançamento Inválido");
                            break;
                        case "AT":
                            DescricaoMotivo = new KeyValuePair<string, string>("AT", "Tipo/Número de Inscrição do Favorecido Inválido");
                            break;
                        case "AU":
                            DescricaoMotivo = new KeyValuePair<string, string>("AU", "Logradouro do Favorecido Não Informado");
                            break;
                        case "AV":
                            DescricaoMotivo = new KeyValuePair<string, string>("AV", "Nº do Local do Favorecido Não Informado");
                            break;
                        case "AW":
                            DescricaoMotivo = new KeyValuePair<string, string>("AW", "Cidade do Favorecido Não Informada");
                            break;
                        case "AX":
                            DescricaoMotivo = new KeyValuePair<string, string>("AX", "CEP/Complemento do Favorecido Inválido");
                            break;
                        case "AY":
                            DescricaoMotivo = new KeyValuePair<string, string>("AY", "Sigla do Estado do Favorecido Inválida");
                            break;
                        case "AZ":
                            DescricaoMotivo = new KeyValuePair<string, string>("AZ", "Código/Nome do Banco Depositário Inválido");
                            break;
                        case "BA":
                            DescricaoMotivo = new KeyValuePair<string, string>("BA", "Código/Nome da Agência Depositária Não Informado");
                            break;
                        case "BB":
                            DescricaoMotivo = new KeyValuePair<string, string>("BB", "Seu Número Inválido");
                            break;
                        case "BC":
                            DescricaoMotivo = new KeyValuePair<string, string>("BC", "Nosso Número Inválido");
                            break;
                        case "BD":
                            DescricaoMotivo = new KeyValuePair<string, string>("BD", "Inclusão Efetuada com Sucesso");
                            break;
                        case "BE":
                            DescricaoMotivo = new KeyValuePair<string, string>("BE", "Alteração Efetuada com Sucesso");
                            break;
                        case "BF":
                            DescricaoMotivo = new KeyValuePair<string, string>("BF", "Exclusão Efetuada com Sucesso");
                            break;
                        case "BG":
                            DescricaoMotivo = new KeyValuePair<string, string>("BG", "Agência/Conta Impedida Legalmente");
                            break;
                        case "BH":
                            DescricaoMotivo = new KeyValuePair<string, string>("BH", "Empresa não pagou salário");
                            break;
                        case "BI":
                            DescricaoMotivo = new KeyValuePair<string, string>("BI", "Falecimento do mutuário");
                            break;
                        case "BJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("BJ", "Empresa não enviou remessa do mutuário");
                            break;
                        case "BK":
                            DescricaoMotivo = new KeyValuePair<string, string>("BK", "Empresa não enviou remessa no vencimento");
                            break;
                        case "BL":
                            DescricaoMotivo = new KeyValuePair<string, string>("BL", "Valor da parcela inválida");
                            break;
                        case "BM":
                            DescricaoMotivo = new KeyValuePair<string, string>("BM", "Identificação do contrato inválida");
                            break;
                        case "BN":
                            DescricaoMotivo = new KeyValuePair<string, string>("BN", "Operação de Consignação Incluída com Sucesso");
                            break;
                        case "BO":
                            DescricaoMotivo = new KeyValuePair<string, string>("BO", "Operação de Consignação Alterada com Sucesso");
                            break;
                        case "BP":
                            DescricaoMotivo = new KeyValuePair<string, string>("BP", "Operação de Consignação Excluída com Sucesso");
                            break;
                        case "BQ":
                            DescricaoMotivo = new KeyValuePair<string, string>("BQ", "Operação de Consignação Liquidada com Sucesso");
                            break;
                        // The CA to CE run describes bar-code checks, so "CD" here means a
                        // divergent or invalid bar-code amount, whereas the 341 table uses "CD"
                        // for a CNPJ/CPF that differs from the registered one.
                        case "CA":
                            DescricaoMotivo = new KeyValuePair<string, string>("CA", "Código de Barras - Código do Banco Inválido");
                            break;
                        case "CB":
                            DescricaoMotivo = new KeyValuePair<string, string>("CB", "Código de Barras - Código da Moeda Inválido");
                            break;
                        case "CC":
                            DescricaoMotivo = new KeyValuePair<string, string>("CC", "Código de Barras - Dígito Verificador Geral Inválido");
                            break;
                        case "CD":
                            DescricaoMotivo = new KeyValuePair<string, string>("CD", "Código de Barras - Valor do Título Divergente/Inválido");
                            break;
                        case "CE":
                            DescricaoMotivo = new KeyValuePair<string, string>("CE", "Código de Barras - Campo Livre Inválido");
                            break;
                        case "CF":
                            DescricaoMotivo = new KeyValuePair<string, string>("CF", "Valor do Documento Inválido");
                            break;
                        case "CG":
                            DescricaoMotivo = new KeyValuePair<string, string>("CG", "Valor do Abatimento Inválido");
                            break;
                        case "CH":
                            DescricaoMotivo = new KeyValuePair<string, string>("CH", "Valor do Desconto Inválido");
                            break;
                        case "CI":
                            DescricaoMotivo = new KeyValuePair<string, string>("CI", "Valor de Mora Inválido");
                            break;
                        case "CJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("CJ", "Valor da Multa Inválido");
                            break;
                        case "CK":
                            DescricaoMotivo = new KeyValuePair<string, string>("CK", "Valor do IR Inválido");
                            break;
                        case "CL":
                            DescricaoMotivo = new KeyValuePair<string, string>("CL", "Valor do ISS Inválido");
                            break;
                        case "CM":
                            DescricaoMotivo = new KeyValuePair<string, string>("CM", "Valor do IOF Inválido");
                            break;
                        case "CN":
                            DescricaoMotivo = new KeyValuePair<string, string>("CN", "Valor de Outras Deduções Inválido");
                            break;
                        case "CO":
                            DescricaoMotivo = new KeyValuePair<string, string>("CO", "Valor de Outros Acréscimos Inválido");
                            break;
                        case "CP":
                            DescricaoMotivo = new KeyValuePair<string, string>("CP", "Valor do INSS Inválido");
                            break;
                        case "HA":
                            DescricaoMotivo = new KeyValuePair<string, string>("HA", "Lote Não Aceito");
                            break;
                        case "HB":
                            DescricaoMotivo = new KeyValuePair<string, string>("HB", "Inscrição da Empresa Inválida para o Contrato");
                            break;
                        case "HC":
                            DescricaoMotivo = new KeyValuePair<string, string>("HC", "Convênio com a Empresa Inexistente/Inválido para o Contrato");
                            break;
                        case "HD":
                            DescricaoMotivo = new KeyValuePair<string, string>("HD", "Agência/Conta Corrente da Empresa Inexistente/Inválido para o Contrato");
                            break;
                        case "HE":
                            DescricaoMotivo = new KeyValuePair<string, string>("HE", "Tipo de Serviço Inválido para o Contrato");
                            break;
                        case "HF":
                            DescricaoMotivo = new KeyValuePair<string, string>("HF", "Conta Corrente da Empresa com Saldo Insuficiente");
                            break;
                        case "HG":
                            DescricaoMotivo = new KeyValuePair<string, string>("HG", "Lote de Serviço Fora de Sequência");
                            break;
                        case "HH":
                            DescricaoMotivo = new KeyValuePair<string, string>("HH", "Lote de Serviço Inválido");
                            break;
                        case "HI":
                            DescricaoMotivo = new KeyValuePair<string, string>("HI", "Arquivo não aceito");
                            break;
                        case "HJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("HJ", "Tipo de Registro Inválido");
                            break;
                        case "HK":
                            DescricaoMotivo = new KeyValuePair<string, string>("HK", "Código Remessa / Retorno Inválido");
                            break;
                        case "HL":
                            DescricaoMotivo = new KeyValuePair<string, string>("HL", "Versão de layout inválida");
                            break;
                        case "HM":
                            DescricaoMotivo = new KeyValuePair<string, string>("HM", "Mutuário não identificado");
                            break;
                        case "HN":
                            DescricaoMotivo = new KeyValuePair<string, string>("HN", "Tipo do benefício não permite empréstimo");
                            break;
                        case "HO":
                            DescricaoMotivo = new KeyValuePair<string, string>("HO", "Benefício cessado/suspenso");
                            break;
                        case "HP":
                            DescricaoMotivo = new KeyValuePair<string, string>("HP", "Benefício possui representante legal");
                            break;
                        case "HQ":
                            DescricaoMotivo = new KeyValuePair<string, string>("HQ", "Benefício é do tipo PA (Pensão alimentícia)");
                            break;
                        case "HR":
                            DescricaoMotivo = new KeyValuePair<string, string>("HR", "Quantidade de contratos permitida excedida");
                            break;
                        case "HS":
                            DescricaoMotivo = new KeyValuePair<string, string>("HS", "Benefício não pertence ao Banco informado");
                            break;
                        case "HT":
                            DescricaoMotivo = new KeyValuePair<string, string>("HT", "Início do desconto informado já ultrapassado");
                            break;
                        case "HU":
                            DescricaoMotivo = new KeyValuePair<string, string>("HU", "Número da parcela inválida");
                            break;
                        case "HV":
                            DescricaoMotivo = new KeyValuePair<string, string>("HV", "Quantidade de parcela inválida");
                            break;
                        case "HW":
                            DescricaoMotivo = new KeyValuePair<string, string>("HW", "Margem consignável excedida para o mutuário dentro do prazo do contrato");
                            break;
                        case "HX":
                            DescricaoMotivo = new KeyValuePair<string, string>("HX", "Empréstimo já cadastrado");
                            break;
                        case "HY":
                            DescricaoMotivo = new KeyValuePair<string, string>("HY", "Empréstimo inexistente");
                            break;
                        case "HZ":
                            DescricaoMotivo = new KeyValuePair<string, string>("HZ", "Empréstimo já encerrado");
                            break;
                        // H1 to H9 are listed after HZ, which has no effect, because each case
                        // label of a string switch is compared independently of its position.
                        case "H1":
                            DescricaoMotivo = new KeyValuePair<string, string>("H1", "Arquivo sem trailer");
                            break;
                        case "H2":
                            DescricaoMotivo = new KeyValuePair<string, string>("H2", "Mutuário sem crédito na competência");
                            break;
                        case "H3":
                            DescricaoMotivo = new KeyValuePair<string, string>("H3", "Não descontado – outros motivos");
                            break;
                        case "H4":
                            DescricaoMotivo = new KeyValuePair<string, string>("H4", "Retorno de Crédito não pago");
                            break;
                        case "H5":
                            DescricaoMotivo = new KeyValuePair<string, string>("H5", "Cancelamento de empréstimo retroativo");
                            break;
                        case "H6":
                            DescricaoMotivo = new KeyValuePair<string, string>("H6", "Outros Motivos de Glosa");
                            break;
                        case "H7":
                            DescricaoMotivo = new KeyValuePair<string, string>("H7", "Margem consignável excedida para o mutuário acima do prazo do contrato");
                            break;
                        case "H8":
                            DescricaoMotivo = new KeyValuePair<string, string>("H8", "Mutuário desligado do empregador");
                            break;
                        case "H9":
                            DescricaoMotivo = new KeyValuePair<string, string>("H9", "Mutuário afastado por licença");
                            break;
                        case "IA":
                            DescricaoMotivo = new KeyValuePair<string, string>("IA", "Primeiro nome do mutuário diferente do primeiro nome do movimento do censo ou diferente da base de Titular do Benefício");
                            break;
                        case "TA":
                            DescricaoMotivo = new KeyValuePair<string, string>("TA", "Lote Não Aceito - Totais do Lote com Diferença");
                            break;
                        // The Y and Z codes exist only here, so for bank 341 they always return
                        // the empty pair.
                        case "YA":
                            DescricaoMotivo = new KeyValuePair<string, string>("YA", "Título Não Encontrado");
                            break;
                        case "YB":
                            DescricaoMotivo = new KeyValuePair<string, string>("YB", "Identificador Registro Opcional Inválido");
                            break;
                        case "YC":
                            DescricaoMotivo = new KeyValuePair<string, string>("YC", "Código Padrão Inválido");
                            break;
                        case "YD":
                            DescricaoMotivo = new KeyValuePair<string, string>("YD", "Código de Ocorrência Inválido");
                            break;
                        case "YE":
                            DescricaoMotivo = new KeyValuePair<string, string>("YE", "Complemento de Ocorrência Inválido");
                            break;
                        case "YF":
                            DescricaoMotivo = new KeyValuePair<string, string>("YF", "Alegação já Informada");
                            break;
                        case "ZA":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZA", "Agência/Conta do Favorecido Substituída");
                            break;
                        case "ZB":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZB", "Divergência entre o primeiro e último nome do beneficiário versus primeiro e último nome na Receita Federal");
                            break;
                        case "ZC":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZC", "Confirmação de Antecipação de Valor");
                            break;
                        case "ZD":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZD", "Antecipação Parcial de Valor");
                            break;
                        case "ZE":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZE", "Título bloqueado na base");
                            break;
                        case "ZF":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZF", "Sistema em contingência – título valor maior que referência");
                            break;
                        case "ZG":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZG", "Sistema em contingência – título vencido");
                            break;
                        case "ZH":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZH", "Sistema em contingência – título indexado");
                            break;
                        case "ZI":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZI", "Beneficiário divergente - Dados do Beneficiário divergente do constante na CIP.");
                            break;
                        case "ZJ":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZJ", "Limite de pagamentos parciais excedidos");
                            break;
                        case "ZK":
                            DescricaoMotivo = new KeyValuePair<string, string>("ZK", "Boleto já liquidado - Título de cobrança já liquidado na base da CIP.");
                            break;
                            #endregion Motivos Gerais CNAB 240    
                    }
                    // Runs only when the general table left the sentinel and the raw bank number
                    // is 237. For bank 237, "5A" misses the general table, reaches this switch and
                    // returns "Agendado sob lista de debito", while bank 1 with "5A" returns the
                    // empty pair.
                    if (DescricaoMotivo.Key == "" && numeroBanco == 237)
                    {
                        #region Motivos Bradesco
                        // The extra codes all start with the digit 5; any other code that missed
                        // the general table still leaves the sentinel for
                        // DescricaoMovimentoRetorno to drop.
                        switch (codigoMotivo)
                        {
                            case "5A":
                                DescricaoMotivo = new KeyValuePair<string, string>("5A", "Agendado sob lista de debito");
                                break;
                            case "5B":
                                DescricaoMotivo = new KeyValuePair<string, string>("5B", "Pagamento não autoriza sob lista de debito");
                                break;
                            case "5C":
                                DescricaoMotivo = new KeyValuePair<string, string>("5C", "Lista com mais de uma modalidade");
                                break;
                            case "5D":
                                DescricaoMotivo = new KeyValuePair<string, string>("5D", "Lista com mais de uma data de pagamento");
                                break;
                            case "5E":
                                DescricaoMotivo = new KeyValuePair<string, string>("5E", "Número de lista duplicado");
                                break;
                            case "5F":
                                DescricaoMotivo = new KeyValuePair<string, string>("5F", "Lista de debito vencida e não autorizada");
                                break;
                            case "5I":
                                DescricaoMotivo = new KeyValuePair<string, string>("5I", "Ordem de Pagamento emitida");
                                break;
                            case "5J":
                                DescricaoMotivo = new KeyValuePair<string, string>("5J", "Ordem de pagamento com data limite vencida");
                                break;
                            case "5M":
                                DescricaoMotivo = new KeyValuePair<string, string>("5M", "Número de lista de debito invalida");
                                break;
                            // "5T" is the last extra code; codes in the same range that are not
                            // listed, such as "5G" or "5Z", pass through this switch without a
                            // match.
                            case "5T":
                                DescricaoMotivo = new KeyValuePair<string, string>("5T", "Pagamento realizado em contrato na condição de TESTE");
                                break;
                        }
                        #endregion
                    }
                    // Ends the default section, reached whether or not the bank 237 lookup ran or
                    // found anything.
                    break;
            }

            // Returns the matched pair, whose key is the code text written in the matching case,
            // or the sentinel from the start of the method when no table held the code.
            return DescricaoMotivo;
        }
        #endregion
    }
}
