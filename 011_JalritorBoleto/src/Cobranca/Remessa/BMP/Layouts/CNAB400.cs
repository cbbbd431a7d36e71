/*
 * Builds a CNAB 400 remittance file carrying bank number 274 from an MV_RemessaBoleto. Gerar picks
 * the file name from TipoArquivo, asks GerarRemessa for the text and optionally writes it to disk.
 * GerarRemessa passes one sequencial counter by reference through GerarHeader, GerarDetalhe and
 * GerarTrailer, so the last six digits of the records number them 1, 2, 3 in order. GerarDetalhe
 * calls GerarDetalheBoleto once per boleto, and a second time when that boleto has an abatimento.
 * Header and trailer take their NFe width choice from the first boleto only.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BMP.Layouts
{
    internal class CNAB400
    {
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo mv_arquivo = new MV_Arquivo();
            try
            {
                // Only the first boleto feeds the Finnet name, the header and the trailer. With an
                // empty Boletos list it is null, so the Finnet name or the header throws, and the
                // catch below rewraps that exception.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Example: SequenciaArquivo 5 gives CB, the day and month, 0000005, then
                        // 01.REM. A TipoArquivo outside these two cases leaves Nome and Extensao
                        // unset.
                        mv_arquivo.Nome = string.Format("CB{0:ddMM}{1:0000000}01.REM", DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        mv_arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        mv_arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                                                        boleto.NumeroBancoNomenclaturaFinnet,
                                                        boleto.ContaCedenteNomenclaturaFinnet,
                                                        DateTime.Now,
                                                        _remessaBoleto.SequencialCobrancaFinnet);
                        mv_arquivo.Extensao = Extencion.REM;
                        break;
                }                
                mv_arquivo.Conteudo = this.GerarRemessa(boleto);
                if (_remessaBoleto.GravarArquivo)
                    mv_arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(mv_arquivo.Conteudo, mv_arquivo.Nome, mv_arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception with the same message and the original kept as
                // InnerException, so callers see one exception type whatever failed.
                throw new Exception(ex.Message, ex);
            }
            return mv_arquivo;
        }

        /// <summary>
        /// Header and trailer go through AppendLine, and each detail already ends in a line break
        /// from GerarDetalhe, so every record, the trailer included, ends with a newline.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder linhas = new StringBuilder();
            // Starts at 0 so the header, which increments first, becomes record 000001.
            int sequencial = 0;            
            linhas.AppendLine(GerarHeader(boleto, ref sequencial));
            linhas.Append(GerarDetalhe(ref sequencial));
            linhas.AppendLine(GerarTrailer(ref sequencial, boleto.GerarChaveAcessoNFeArquivoRemessa));
            return linhas.ToString();
        }

        /// <summary>
        /// The fields sum to 400 positions if the helper fills each to the width asked. The filler
        /// of 321 instead of 277 adds the 44 positions the NFe key takes in the details, so every
        /// record is 444 long.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder header = new StringBuilder();
            sequencial++;
            header.Append("0");
            header.Append("1");
            header.Append("REMESSA");
            header.Append("01");
            header.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            header.Append("274");
            header.Append(FuncoesHelper.FormataCampo("BMP Money Plus", 15, " ", AlinhametoValor.Esquerda));
            header.AppendFormat("{0:ddMMyy}", DateTime.Now);
            header.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo("MX", 2, " ", AlinhametoValor.Esquerda));
            header.AppendFormat("{0:0000000}", _remessaBoleto.SequenciaArquivo);            
            header.Append(FuncoesHelper.FormataCampo(" ", boleto.GerarChaveAcessoNFeArquivoRemessa ? 321 : 277, " ", AlinhametoValor.Esquerda));
            header.AppendFormat("{0:000000}", sequencial);
            return header.ToString();
        }

        /// <summary>
        /// Example: two boletos, the first with ValorAbatimento 10. The first gives records 2 and 3
        /// (occurrence 01, then 04), the second gives record 4, and the trailer becomes 5.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(this.GerarDetalheBoleto(boleto, ref sequencial));
                if (boleto.ValorAbatimento > 0)
                    detalhe.AppendLine(this.GerarDetalheBoleto(boleto, ref sequencial, true));
            }
            return detalhe.ToString();
        }

        /// <summary>
        /// Builds one detail record of 400 positions, or 444 when this boleto's own
        /// GerarChaveAcessoNFeArquivoRemessa is set. With abatimento true, the occurrence code
        /// becomes 04 and ValorAbatimento replaces the zeros.
        /// </summary>
        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial++;

            detalhe.Append("1");
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 19, " ", AlinhametoValor.Esquerda));
            detalhe.Append("0"); // Sacador
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
            detalhe.Append("274");

            // Multa is written as a percentage times 100 in four digits: 2.5 becomes 250, shown as
            // 0250. A Multa of 100 or more gives five or more digits and lengthens the record.
            if (boleto.Multa > 0)
            {
                detalhe.Append("2"); // Percentual
                detalhe.AppendFormat("{0:0000}", (boleto.Multa * 100));
            }
            else
            {
                detalhe.Append("0"); // Nao tem
                detalhe.Append("0000");
            }

            // Together with the switch below, this writes 12 positions here and one carteira flag
            // later. An Emitente outside these two cases writes neither and shortens the record.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
                    break;
                case Emitente.Banco:
                    detalhe.Append(FuncoesHelper.FormataCampo("0", 11, "0", AlinhametoValor.Direita));
                    detalhe.Append(" "); // Digito da posicao 12 a 23
                    break;
            }

            detalhe.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    detalhe.Append("2");
                    break;
                case Emitente.Banco:
                    detalhe.Append("1");
                    break;
            }
            detalhe.Append("N");
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));
            detalhe.Append(" ");
            detalhe.Append("0");
            detalhe.Append("  ");
            if (abatimento)
                detalhe.Append("04");
            else
                detalhe.Append("01");//Cod Ocorrência - Remessa
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
            detalhe.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Value in cents across 13 digits: 150.75 becomes 15075, shown as 0000000015075.
            detalhe.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            detalhe.Append("000");//Banco Cobrador
            detalhe.Append("00000");
            detalhe.Append("01");//Cod Especie
            detalhe.Append("N");//Aceite
            detalhe.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);

            // With Protesto, writes code 06 and the day count in two digits; without it, four
            // zeros.
            if (boleto.Protesto)
            {
                detalhe.Append("06");//Cod Protesto
                detalhe.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);//Dias p/ Protesto
            }
            else
            {
                detalhe.Append("00");
                detalhe.Append("00");
            }

            // Interest amount from the percentage: Valor 1000 with JurosMora 1 gives 10.00, which
            // is written as 1000 across 13 digits.
            decimal valorJurosMora = Evvavex.Util.ConversorHelper.Round(((boleto.Valor * boleto.JurosMora) / 100),2);
            detalhe.AppendFormat("{0:0000000000000}", valorJurosMora * 100);
            detalhe.Append("000000");
            detalhe.Append("0000000000000");
            detalhe.Append("0000000000000");
            if (abatimento)
                detalhe.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);
            else
                detalhe.Append("0000000000000");

            // A null Cli_CPFCNPJ makes the lifted comparison false, so it yields 02, the same as a
            // value longer than 11 characters.
            detalhe.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");// Identificacao pagador
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());// Endereco pagador
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));
            // Keeps only the digits of the CEP, then places them left-aligned with zero fill in
            // eight positions.
            detalhe.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 60, " ", AlinhametoValor.Esquerda).ToUpper());

            // Appends the 44-position NFe key according to this boleto's flag, while the header
            // and trailer widths follow the first boleto's flag.
            if (boleto.GerarChaveAcessoNFeArquivoRemessa)
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, " ", AlinhametoValor.Esquerda));

            detalhe.AppendFormat("{0:000000}", sequencial);
            return detalhe.ToString();
        }

        /// <summary>
        /// 1 + 393 + 6 gives 400 positions; with 437 the trailer is 444, matching the NFe layout.
        /// </summary>
        private string GerarTrailer(ref int sequencial, bool gerarChaveAcessoNFeArquivoRemessa = false)
        {
            StringBuilder trailer = new StringBuilder();
            sequencial++;
            trailer.Append("9");
            trailer.Append(FuncoesHelper.FormataCampo(" ", gerarChaveAcessoNFeArquivoRemessa ? 437 : 393, " ", AlinhametoValor.Esquerda));
            trailer.AppendFormat("{0:000000}", sequencial);
            return trailer.ToString();
        }
    }
}
