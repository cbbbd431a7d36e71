/*
 * Holds the fields of a sale result returned by a SAT device and turns its numeric codes into
 * readable Portuguese text. Callers fill the string properties: session, return and alert codes,
 * the encoded CF-e file, key and totals. They then read the derived members. Mensagem describes
 * the alert code unless a message was assigned, and MensagemCodigoRetorno describes the return
 * code. Autorizado and ErroAssinaturaAC test for specific code strings, and XmlAutorizado decodes
 * ArquivoCFe through TratarRetornoSat. Each derived getter recomputes from the current property
 * values on every read, so changing a code later changes what it reports.
 */
using System;

namespace Jalritor.SAT.Entidades
{
    public class RetornoVenda
    {
        /// <summary>
        /// Sets nothing, so every string property starts null and CodNota starts at 0; the derived
        /// getters below therefore have to cope with null codes.
        /// </summary>
        public RetornoVenda()
        {

        }

        public string NumeroSessao { get; set; }

        /// <summary>
        /// Kept as text rather than a number because Autorizado needs the exact five-character form
        /// "06000", while MensagemCodigoRetorno parses it numerically and so maps both "06000" and
        /// "6000" to the success text.
        /// </summary>
        public string CodigoRetorno { get; set; }

        /// <summary>
        /// Read as raw text by ErroAssinaturaAC but parsed to an int by Mensagem, so the two can
        /// disagree on padded values.
        /// </summary>
        public string CodigoAlerta { get; set; }

        public string CodigoReferencia { get; set; }

        public string MensagemSefaz { get; set; }

        /// <summary>
        /// Encoded CF-e content; XmlAutorizado passes it to TratarRetornoSat.Base64Decode to obtain
        /// the XML.
        /// </summary>
        public string ArquivoCFe { get; set; }

        public string TimeStamp { get; set; }

        public string ChaveConsulta { get; set; }

        /// <summary>
        /// Stored as text; nothing in this class parses, formats or validates the total.
        /// </summary>
        public string ValorTotalCFe { get; set; }

        public string CpfCnpj { get; set; }

        public string AssinaturaQrCode { get; set; }

        public Jalritor.NF_e.Entidade.NFe Nfe { get; set; }

        public int CodNota { get; set; }

        /// <summary>
        /// Backing store for Mensagem that holds exactly what was assigned; the getter decides
        /// whether to return it or substitute alert-code text.
        /// </summary>
        private string _mensagem { get; set; }
        public string Mensagem
        {
            get
            {
                // The literal text "null" is the marker meaning "no message was set", so the alert
                // code picks the text. If _mensagem was never assigned it is a null reference, and
                // it is treated the same way as the marker, so the alert code picks the text too.
                if (_mensagem == null || _mensagem.Equals("null"))
                {
                    try
                    {
                        // Convert.ToInt32 returns 0 for a null string, so a missing code reaches
                        // the default branch rather than the catch. Text that is not an integer,
                        // or lies outside the Int32 range, throws and lands in the catch. Leading
                        // zeros are accepted: "01085" becomes 1085.
                        int codigoAlerta = Convert.ToInt32(this.CodigoAlerta);
                        // Cases are keyed by numeric value and not listed in order. The text
                        // prefixes separate rejections ("Rejeição"), alerts ("Alerta") and errors
                        // ("Erro"), and 1457 and 1510 return the same text.
                        switch (codigoAlerta)
                        {
                            case 1002:
                                return "Erro: Código da UF não confere com a Tabela do IBGE Válido até 31/12/2015.";
                            case 1003:
                                return "Erro: Código da UF diferente da UF registrada no SAT Válido até 31/12/2015.";
                            case 1004:
                                return "Rejeição: Rejeição: Versão do leiaute do arquivo de entrada do SAT não é válida. Nova redação, efeitos a partir de 01.07.18. Rejeição: Versão do leiaute do arquivo de entrada do SAT não é válida de acordo com a Tabela de Vigência de Leiaute disponível nos parâmetros de gestão.";
                            case 1005:
                                return "Alerta: Versão do leiaute do arquivo de entrada do SAT não é a mais atual. Nova redação, efeitos a partir de 01.07.18. Alerta: Versão do leiaute do arquivo de entrada do SAT não é a mais atual de acordo com a Tabela de Vigência de Leiaute disponível nos parâmetros de gestão.";
                            case 1226:
                                return "Rejeição: Código da UF do  Emitente diverge da UF receptora..";
                            case 1450:
                                return "Rejeição: Código de modelo de documento fiscal diferente de 59.";
                            case 1258:
                                return "Rejeição: Data/hora inválida. Problemas com o relógio interno do SAT-CF-e.";
                            case 1224:
                                return "Rejeição: CNPJ da Software House inválido.";
                            // 1455 here and 1085 further down both concern the commercial
                            // application signature; they are the two codes ErroAssinaturaAC
                            // checks, by exact string.
                            case 1455:
                                return "Rejeição: Assinatura do Aplicativo Comercial não é válida.";
                            case 1207:
                                return "Rejeição: CNPJ do emitente inválido.";
                            case 1203:
                                return "Rejeição: Emitente não autorizado para uso do SAT.";
                            case 1229:
                                return "Rejeição: IE do emitente não informada.";
                            case 1230:
                                return "Rejeição: IE do emitente diferente da IE do contribuinte autorizado para uso do SAT.";
                            case 1457:
                                return "Rejeição: Código de Natureza da Operação para ISSQN inválido.";
                            case 1507:
                                return "Rejeição: Indicador de rateio para ISSQN inválido.";
                            case 1235:
                                return "Rejeição: CNPJ do destinatário inválido.";
                            case 1237:
                                return "Rejeição: CPF do destinatário inválido.";
                            case 1019:
                                return "Rejeição: Numeração dos itens não é sequencial crescente.";
                            case 1459:
                                return "Rejeição: Código do produto ou serviço em branco.";
                            case 1460:
                                return "Rejeição: GTIN do item inválido.";
                            case 1461:
                                return "Rejeição: Descrição do produto ou serviço em branco serviço em branco.";
                            case 1462:
                                return "Rejeição: CFOP não é de Operação de saída prevista para CF-e-SAT.";
                            case 1463:
                                return "Rejeição: Unidade Comercia do produto ou serviço em branco.";
                            case 1464:
                                return "Rejeição: Quantidade Comercial do item inválido.";
                            case 1465:
                                return "Rejeição: Valor Unitário do item inválido.";
                            case 1467:
                                return "Rejeição: Regra de cálculo do Item inválido (diferente de A e T).";
                            case 1468:
                                return "Rejeição: Valor do Desconto do item inválido.";
                            case 1469:
                                return "Rejeição: Valor de outras despesas acessórias do item inválido.";
                            case 1535:
                                return "Rejeição: Código da credenciadora de cartão de débito ou crédito inválido.";
                            case 1220:
                                return "Rejeição: Valor do rateio do desconto sobre subtotal do item inválido.";
                            case 1228:
                                return "Rejeição: Valor do rateio do acréscimo sobre subtotal do item inválido.";
                            case 1751:
                                return "Rejeição: Não informado código do produto.";
                            case 1752:
                                return "Rejeição: Código de produto informado fora do padrão ANP.";
                            case 1534:
                                return "Rejeição: Valor aproximado dos tributos do produto negativo.";
                            case 1533:
                                return "Rejeição: Valor aproximado dos tributos do CF-e_SAT negativo. Grupo ICMS - ICMS00.";
                            case 1471:
                                return "Rejeição: Origem da mercadoria do Item inválido (diferente de 0, 1 ,2, 3, 4, 5, 6, 7, 8).";
                            case 1472:
                                return "Rejeição: CST do Item inválido (diferente de 00, 20, 90).";
                            case 1473:
                                return "Rejeição: Alíquota efetiva do ICMS do item não é maior ou igual a zero.";
                            case 1601:
                                return "Alerta: Código de regime tributário é incompatível com o grupo de ICMS00.";
                            case 1475:
                                return "Rejeição: CST do Item inválido (diferente de 40 e 41 e 60).";
                            case 1602:
                                return "Alerta: Código de regime tributário é incompatível com o grupo de ICMS40.";
                            case 1476:
                                return "Rejeição: Código de situação da operação - Simples Nacional - do Item inválido (diferente de 102, 300, 400 e 500).";
                            case 1603:
                                return "Alerta: Código de regime tributário é incompatível com o grupo de ICMSSN102.";
                            case 1477:
                                return "Rejeição:Código de situação da operação - Simples Nacional - do Item inválido (diferente de 900).";
                            case 1604:
                                return "Alerta: Código de regime tributário é incompatível com o grupo de ICMSSN900.";
                            case 1478:
                                return "Rejeição: Código de Situação Tributária do PIS Inválido (diferente de 01, 02 e 05).";
                            case 1479:
                                return "Rejeição: Base de cálculo do PIS do item inválido.";
                            case 1480:
                                return "Rejeição: Alíquota do PIS do item não é maior ou igual a zero. Grupo PIS – PISQtde.";
                            case 1482:
                                return "Rejeição: Código de Situação Tributária do PIS Inválido (diferente de 03).";
                            case 1483:
                                return "Rejeição: Qtde Vendida do item não é maior ou igual a zero.";
                            case 1484:
                                return "Rejeição: Alíquota do PIS em R$ do item não é maior ou igual a zero.Grupo PIS – PISNT.";
                            case 1486:
                                return "Rejeição: Código de Situação Tributária do PIS Inválido (diferente de 04, 06, 07, 08 e 09)Grupo PIS – PISSN.";
                            case 1487:
                                return "Rejeição: Código de Situação Tributária do PIS inválido (diferente de 49)Grupo PIS – PISOutr.";
                            case 1488:
                                return "Rejeição: Código de Situação Especificação Técnica de Requisitos - SAT - Direitos Reservados - Versão ER 2.22.04 de 22/05/2017 271 Tributária do PIS Inválido (diferente de 99)Tributária do PIS Inválido (diferente de 99).";
                            case 1490:
                                return "Rejeição: Código de Situação Tributária da COFINS Inválido (diferente de 01, 02 e 05).";
                            case 1491:
                                return "Rejeição: Base de cálculo do COFINS do item inválido.";
                            case 1492:
                                return "Rejeição: Alíquota da COFINS do item não é maior ou igual a zero..";
                            case 1494:
                                return "Rejeição: Código de Situação Tributária da COFINS Inválido (diferente de 03).";
                            case 1496:
                                return "Rejeição: Alíquota da COFINS em R$ do item não é maior ou igual a zero.";
                            case 1498:
                                return "Rejeição: Código de Situação Tributária da COFINS Inválido (diferente de 04, 06, 07, 08 e 09).";
                            case 1499:
                                return "Rejeição: Código de Situação Tributária da COFINS Inválido (diferente de 49).";
                            case 1500:
                                return "Rejeição: Código de Situação Tributária da COFINS Inválido (diferente de 99).";
                            case 1501:
                                return "Rejeição: Operação com tributação de ISSQN sem informar a Inscrição Municipal.";
                            case 1503:
                                return "Rejeição: Valor das deduções para o ISSQN do item não é maior ou igual a zero.";
                            case 1505:
                                return "Rejeição: Alíquota efetiva do ISSQN do item não é maior ou igual a 2,00 (2%) e menor ou igual a 5,00 (5%).";
                            case 1287:
                                return "Rejeição: Código Município do FG -ISSQN: dígito inválido. Exceto os códigos descritos no Anexo 2 que apresentam dígito inválido.";
                            case 1509:
                                return "Rejeição:Código municipal de \tTributação do ISSQN do Item em branco.";
                            case 1510:
                                return "Rejeição: Código de Natureza da Operação para ISSQN inválido.";
                            case 1511:
                                return "Rejeição: Indicador de Incentivo Fiscal do ISSQN do item inválido (diferente de 1 e 2).";
                            case 1527:
                                return "Rejeição: Código do Meio de Pagamento inválido.";
                            case 1528:
                                return "Rejeição: Valor do Meio de Pagamento inválido.";
                            case 1408:
                                return "Rejeição: Valor total do CF-e-SAT maior que o somatório dos valores de Meio de Pagamento empregados em seu pagamento.";
                            case 1409:
                                return "Rejeição: Valor total do CF-e-SAT supera o máximo permitido no arquivo de Parametrização de Uso.";
                            case 1073:
                                return "Rejeição: Valor de Desconto sobre total não é maior ou igual a zero..";
                            case 1074:
                                return "Rejeição: Valor de Acréscimo sobre total não é maior ou igual a zero..";
                            // 1084 and 1085 carry no "Rejeição" or "Alerta" prefix, unlike most
                            // entries, so callers cannot classify them by prefix.
                            case 1084:
                                return "Formatação do Certificado não é válido.";
                            case 1085:
                                return "Assinatura do Aplicativo Comercial não confere com o registro do SAT.";
                            // 1998 and 1999 are the catch-all rejections: negative values
                            // resulting from the input data, and an unidentified error.
                            case 1998:
                                return "Rejeição: Não é possível gerar o cupom com os dados de entrada informados, pois resultam valores negativos.";
                            case 1999:
                                return "Rejeição: Erro não identificado.";
                            // Any integer without a case lands here with the raw CodigoAlerta text
                            // appended. That includes 0 from a null code, where the concatenation
                            // inserts nothing and leaves two adjacent spaces.
                            default: return "Código de refêrência " + this.CodigoAlerta + " não mapeado.";

                        }
                    }
                    catch
                    {
                        // Reached only when the conversion throws, so a non-numeric alert code
                        // yields this fixed text and the code itself is not shown.
                        return "Código de alerta não presente. Mensagem inexistente";
                    }
                }
                else
                {
                    // An assigned message wins over CodigoAlerta even when an alert code is
                    // present. An empty string is returned as is, because only null and "null"
                    // trigger the lookup.
                    return _mensagem;
                }
            }
            // Stores any value unchanged; assigning null or "null" makes the getter fall back to
            // the alert-code text again.
            set { _mensagem = value; }
        }

        /// <summary>
        /// Maps CodigoRetorno to a description on each read; unlike Mensagem it has no setter, so
        /// the text cannot be overridden.
        /// </summary>
        public string MensagemCodigoRetorno
        {
            get
            {
                try
                {
                    // Same parsing rules as in Mensagem: null becomes 0 and hits the default,
                    // "06000" becomes 6000, and non-integer or out-of-range text throws into the
                    // catch.
                    int codigoRetorno = Convert.ToInt32(this.CodigoRetorno);
                    switch (codigoRetorno)
                    {
                        // 6000 is the only success code; every other listed value describes an
                        // activation, link, block, size or processing problem.
                        case 6000: return "Emitido com sucesso.";
                        case 6001: return "Código de ativação inválido. Verificar o código e tentar mais uma vez. ";
                        case 6002: return "SAT ainda não ativado. Efetuar ativação. ";
                        case 6003: return "SAT não vinculado ao AC. Efetuar vinculação ";
                        case 6004: return "Vinculação do AC não confere. Efetuar vinculação ";
                        case 6005: return "Tamanho do CF-e-SAT superior a 1.500KB. Dividir CF-e-SAT em dois ou mais documentos. ";
                        case 6006: return "SAT bloqueado pelo contribuinte. Não é possível realizar venda ";
                        case 6007: return "SAT bloqueado pela SEFAZ. Não é possível realizar venda ";
                        case 6008: return "SAT bloqueado por falta de comunicação. Não é possível realizar venda até ser restabelecida a comunicação com a SEFAZ. ";
                        case 6009: return "SAT bloqueado, código de ativação incorreto. Aguarde o número de minutos conforme tabela de bloqueio em caso de tentativas erradas do código de ativação ";
                        case 6010: return "Erro de validação do conteúdo. Informar o erro de acordo com a tabela do item 6.3 ";
                        // 6098 means the SAT is busy with another function, so the text asks for a
                        // retry rather than an error report.
                        case 6098: return "SAT em processamento. Tente novamente. Em casos onde o SAT estiver processando outra função ";
                        case 6099: return "Erro desconhecido na emissão. Informar o administrador. ";
                        default: return "Código de retorno " + this.CodigoRetorno + " não mapeado.";
                    }
                }
                catch
                {
                    // Produces the same wording as the default branch, so this message alone does
                    // not distinguish an unknown integer from non-numeric text.
                    return "Código de retorno " + this.CodigoRetorno + " não mapeado.";
                }
            }
        }

        public bool Autorizado
        {
            get
            {
                // True only for the exact string "06000"; "6000", " 06000" or null give false even
                // though MensagemCodigoRetorno reports success for "6000".
                return this.CodigoRetorno == "06000";
            }
        }

        public bool ErroAssinaturaAC
        {
            get
            {
                // Compares CodigoAlerta as a string, so only the unpadded forms "1085" and "1455"
                // match; a padded "01085" is still described by Mensagem but leaves this false.
                return (this.CodigoAlerta == "1085" || this.CodigoAlerta == "1455");
            }
        }

        public string XmlAutorizado
        {
            get
            {
                try
                {
                    // Decoded again on every read, with nothing cached between calls.
                    return TratarRetornoSat.Base64Decode(this.ArquivoCFe);
                }
                catch (Exception)
                {
                    // Any exception from decoding is swallowed, so a null result only tells the
                    // caller there is no usable XML, not why.
                    return null;
                }
            }
        }
    }
}
