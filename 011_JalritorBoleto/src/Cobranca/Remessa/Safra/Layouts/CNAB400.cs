/*
 * Builds a 400-column remittance text file from one MV_RemessaBoleto. Gerar names the file from
 * TipoArquivo and the first slip, then GerarRemessa writes a header, one or two detail records per
 * slip and a trailer. One counter is passed by ref through all three parts, so each record ends
 * with its own running position. The text can also be written to disk, and any exception is
 * rethrown wrapped with the same message.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Safra.Layouts
{
    internal class CNAB400
    {
        /// <summary>
        /// The request whose slips, sequence numbers and options feed every record; it is read on
        /// each call to Gerar, and Aceite on its slips may be set here.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();
            try
            {
                // The header takes cedente data from this first slip only. With an empty Boletos
                // list, boleto is null and building the file ends in the rethrown exception below.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Example: sequence 7 on the 5th of the month gives MesArquivo() followed
                        // by "050007.CRM".
                        arquivo.Nome = string.Format("{0}{1:dd}{2:0000}.CRM", FuncoesHelper.MesArquivo(), DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.CRM;
                        break;

                    case TipoArquivo.Finnet:
                        // Any TipoArquivo other than these two leaves Nome and Extensao unset, but
                        // the content is still generated.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }
                arquivo.Conteudo = GerarRemessa(boleto);
                // Diretorio is filled only when the file is written; otherwise it stays unset.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Keeps the message and nests the original exception as InnerException.
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder remessa = new StringBuilder();
            // Starts at 0 so the header is record 1, the details follow in order, and the trailer
            // gets the last number.
            int numeroSequencia = 0;
            remessa.AppendLine(GerarHeader(boleto, ref numeroSequencia));
            // Append rather than AppendLine, because every detail line already ends with its own
            // line break from GerarDetalhe.
            remessa.Append(GerarDetalhe(ref numeroSequencia));
            remessa.AppendLine(GerarTrailer(ref numeroSequencia));
            return remessa.ToString();
        }

        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder header = new StringBuilder();
            // Incremented before use, so the header carries 000001.
            sequencial++;
            header.Append("0"); //ID REGISTRO 001 001
            header.Append("1"); //ID ARQUIVO 002 002
            header.Append("REMESSA"); //LITERAL_REMESSA 003 009
            header.Append("01"); //CODIGO DE SERVICO 010 011
            if (!boleto.ContaTitulosDescontados)
                header.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda)); //LITERAL_SERVICO 012 026
            else
                header.Append(FuncoesHelper.FormataCampo("DESCONTO", 15, " ", AlinhametoValor.Esquerda)); //LITERAL_SERVICO 012 026
            // CodigoCedente is right-aligned and zero-padded to 14 characters.
            header.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 14, "0", AlinhametoValor.Direita)); //AGENCIA_CEDENTE 030 034 (OBS COD_CEDENTE=AGENCIA+CONTA COBRANCA+ DV CONTA COBRANCA)
            header.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda)); //CONTA_CEDENTE 035 046
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //NOME_CEDENTE 047 076
            header.Append("422"); //COD_BANCO 077 079 
            header.Append(FuncoesHelper.FormataCampo("BANCO SAFRA", 15, " ", AlinhametoValor.Esquerda)); //NOME_BANCO 080 094
            header.AppendFormat("{0:ddMMyy}", DateTime.Now); //DATA_GERACAO 095 100 DDMMAA
            header.Append(FuncoesHelper.FormataCampo(" ", 291, " ", AlinhametoValor.Esquerda)); //BRANCOS 101 391
            // {0:000} pads to at least three digits; a sequence above 999 would widen the line.
            header.AppendFormat("{0:000}", _remessaBoleto.SequenciaArquivo); //NUMERO_REMESSA 392 394            
            header.AppendFormat("{0:000000}", sequencial); //NUM_SEQ_REGISTRO 395 400
            return header.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            // A slip with ValorAbatimento above zero adds a second record with occurrence 04.
            // Example: three slips, one of them with a rebate, give detail numbers 2 to 5 and
            // trailer number 6.
            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));
                if (boleto.ValorAbatimento > 0)
                    detalhe.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));
            }
            return detalhe.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder detalheBoleto = new StringBuilder();
            sequencial++;
            detalheBoleto.Append("1"); //IDENTIFICACAO REGISTRO 001 001
            detalheBoleto.Append("02"); //COD_INSCRICAO_EMPRESA 002 003
            // Emi_CNPJ is appended with no padding, so it must already be 14 characters to keep
            // the later columns in place.
            detalheBoleto.Append(boleto.Emi_CNPJ); //NUM_INSCRICAO_EMPRESA 004 017
            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 14, "0", AlinhametoValor.Direita)); //CODIGO_CEDENTE 018 031 (Codigo na agencia do titulo)
            detalheBoleto.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita)); //BRANCOS 032 037
            detalheBoleto.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda)); //USO_EMPRESA 038 062            
            // For discounted accounts, Nosso Número becomes nine zeros and today's date is written
            // as the discount date.
            if (!boleto.ContaTitulosDescontados)
            {
                // Appended as is; the layout expects exactly 9 characters here.
                detalheBoleto.Append(boleto.NossoNumero); //NOSSO_NUMERO 063 071
                detalheBoleto.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Esquerda)); //BRANCOS 072 101
                detalheBoleto.Append("0"); //IND_TIPO_COBRANCA 102 102
            }
            else
            {
                detalheBoleto.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Esquerda)); //NOSSO_NUMERO 063 071
                detalheBoleto.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda)); //Nº Desc 072 079                
                detalheBoleto.AppendFormat("{0:ddMMyy}", DateTime.Now); //Dt Desc 080 085
                detalheBoleto.Append(FuncoesHelper.FormataCampo(" ", 17, " ", AlinhametoValor.Esquerda)); //BRANCOS 086 102
            }
            detalheBoleto.Append("00"); //IND_CARTEIRA 103 104
            detalheBoleto.Append(" "); //BRANCOS 105 105
            // A slip without protest writes 00 whatever NumeroDiasProtesto holds.
            if (boleto.Protesto)
                detalheBoleto.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //IND_PRAZO_PROTESTO 106 107      
            else
                detalheBoleto.Append("00");

            // A blank or "0" Carteira falls back to 1, or to 2 for discounted accounts. Any other
            // value is written through Int().
            if (string.IsNullOrWhiteSpace(boleto.Carteira) || boleto.Carteira == "0")
            {
                if (!boleto.ContaTitulosDescontados)
                    detalheBoleto.Append("1"); //COD_CARTEIRA 108 108 823=1-Solicitação de Cobrança                                                 
                else
                    detalheBoleto.Append("2"); // Carteira de Título Descontado
            }
            else
            {
                detalheBoleto.Append(boleto.Carteira.Int().ToString());
            }

            // 04 marks the extra rebate record built by GerarDetalhe; 01 is the normal entry.
            if (abatimento)
                detalheBoleto.Append("04"); //COD_OCORRENCIA 109 110
            else
                detalheBoleto.Append("01"); //COD_OCORRENCIA 109 110

            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda)); //NUM_TITULO_CEDENTE 111 120            
            detalheBoleto.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); //DATA_VENCIMENTO 121 126            
            // The value is turned into cents with no decimal part. Example: 150.75 becomes
            // 0000000015075.
            detalheBoleto.AppendFormat("{0:0000000000000}", boleto.Valor * 100); //VALOR_TITULO 127 139
            detalheBoleto.Append("422"); //COD_BANCO 140 142
            if (!boleto.ContaTitulosDescontados)
                detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //AGENCIA_COBRADORA 143 147
            else
                detalheBoleto.Append("00000"); //AGENCIA_COBRADORA 143 147

            detalheBoleto.Append("01"); //ESPECIE_TITULO 148 149

            // This also sets the default "N" on the slip object itself, not only in the output.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            detalheBoleto.Append(boleto.Aceite); //IND_ACEITE 150 150
            detalheBoleto.AppendFormat("{0:ddMMyy}", boleto.DataDocumento); //DATA_EMISSAO_TITULO 151 156
            // Instruction 16 is written only when Multa is positive, and 01 only when JurosMora is
            // positive; otherwise 00 and 08 are written.
            if (boleto.Multa > 0)
                detalheBoleto.Append("16"); //IND_1INSTRUCAO 157 158 16 = Cobrar Multa          
            else
                detalheBoleto.Append("00");
            if (boleto.JurosMora > 0)
                detalheBoleto.Append("01"); //IND_2INSTRUCAO 159 160 01 = Cobrar Juros  
            else
                detalheBoleto.Append("08");
            // JurosMora is treated as a percentage of Valor and written in cents. Example: Valor
            // 200.00 with JurosMora 1 gives 2.00, written as 0000000000200.
            detalheBoleto.AppendFormat("{0:0000000000000}", (boleto.Valor * boleto.JurosMora / 100) * 100); //VALOR_MORA 161 173
            detalheBoleto.Append("000000"); //DATA_DESCONTO 174 179
            detalheBoleto.Append("0000000000000"); //VALOR_DESCONTO 180 192
            // Columns 206–218 hold the rebate on a rebate record. Otherwise they hold the fine
            // date and value when Multa is positive, or else zeros.
            if (!boleto.ContaTitulosDescontados)
            {
                detalheBoleto.Append("0000000000000"); //VALOR_IOF 193 205
                if (abatimento)
                {
                    detalheBoleto.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100); //VALOR_ABATIMENTO 206 218
                }
                else
                {
                    if (boleto.Multa > 0)
                    {
                        // The fine starts the day after the due date. Multa 2 is written as 0200,
                        // and the trailing 000 keeps the block at 13 characters.
                        detalheBoleto.AppendFormat("{0:ddMMyy}", boleto.DataVencimento.AddDays(1)); //DATA_MULTA 206 211 
                        detalheBoleto.AppendFormat("{0:0000}", boleto.Multa * 100); //VALOR_MULTA 212 215   
                        detalheBoleto.Append("000"); //BRANCOS 216 218
                    }
                    else
                    {
                        detalheBoleto.Append("0000000000000"); //VALOR_ABATIMENTO 206 218    
                    }                    
                }
            }
            else
            {
                // Discounted accounts leave both fields blank instead of zero-filled.
                detalheBoleto.Append("             "); //VALOR_IOF 193 205
                detalheBoleto.Append("             "); //VALOR_ABATIMENTO 206 218
            }
            // A document of 11 characters or fewer is treated as a CPF (01). A longer or null
            // document gives 02, because a null length does not pass the <= 11 test.
            detalheBoleto.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02"); //TIPO_INSCRICAO_PAGADOR 219 220
            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita)); //NUM_INSCRICAO_PAGADOR 221 234            
            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); //NOME_PAGADOR 235 274
            // Street, number and complement are joined with spaces and trimmed, so missing parts
            // leave no stray edge spaces.
            detalheBoleto.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //DESC_ENDERECO_PAGADOR 275 314
            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 10, " ", AlinhametoValor.Esquerda)); //DESC_BAIRRO_PAGADOR 315 324
            detalheBoleto.Append("  "); //BRANCOS 325 326
            // Only the digits of the CEP are kept before it is padded to 8.
            detalheBoleto.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, " ", AlinhametoValor.Esquerda)); //NUM_CEP_PAGADOR 327 334            
            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //DESC_MUNICIPIO_PAGADOR 335 349
            detalheBoleto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda).ToUpper()); //SIG_UF_PAGADOR 350 351
            detalheBoleto.Append("                              "); //CONTINUACAO 352 368
            detalheBoleto.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda)); //Dias Protesto 369 374
            if (!boleto.ContaTitulosDescontados)
                detalheBoleto.Append("0"); //IND_COBRANCA 375 375
            else
                detalheBoleto.Append(" "); //IND_COBRANCA 375 375

            detalheBoleto.Append("422"); //COD_BANCO 376 378
            detalheBoleto.AppendFormat("{0:000}", _remessaBoleto.SequenciaArquivo); //NUMERO_REMESSA 379 381            
            // Same counter as the header and trailer, so line numbers run on without gaps.
            detalheBoleto.AppendFormat("{0:000000}", sequencial); //NUM_SEQ_REGISTRO 382 400
            return detalheBoleto.ToString();
        }

        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder trailer = new StringBuilder();
            // Takes the next number after the last detail record.
            sequencial++;
            trailer.Append("9"); //ID REGISTRO 001 001
            trailer.Append(FuncoesHelper.FormataCampo(" ", 367, " ", AlinhametoValor.Esquerda)); //BRANCOS 002 368
            // Counts the entries in Boletos, so a slip with a rebate record still adds only one.
            trailer.AppendFormat("{0:00000000}", _remessaBoleto.Boletos.Count); //QTDE_REGISTRO 369 378
            // The sum is rounded to two places and then turned into cents. Example: 100.10 + 50.05
            // gives 000000000015015.
            trailer.AppendFormat("{0:000000000000000}", (_remessaBoleto.Boletos.Sum(x => x.Valor)).Round(2) * 100); //VALOR_TOTAL_REMESSA 379 393)
            trailer.AppendFormat("{0:000}", _remessaBoleto.SequenciaArquivo); //NUM_AVISO_BANCARIO 394 400
            trailer.AppendFormat("{0:000000}", sequencial); //BRANCOS 395 400
            return trailer.ToString();
        }
    }
}
