/*
 * Builds the text of a CNAB240 payment remittance from one MV_RemessaPagamento. Gerar names the
 * file and calls GerarRemessa, which sorts the titles into up to five lots and writes the file
 * header, each non-empty lot and the file trailer, one record per line. Each lot is a lot header,
 * detail segments and a lot trailer. The counters are shared instance state: GerarHeaderLote
 * advances the lot number that later segments and the lot trailer stamp, and each segment advances
 * _sequencial. GerarTrailerLote folds the lot's count into the file total, so the calls must run
 * in this order.
 */
using Evvavex.Util;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento.Remessa.Unicred.Layouts
{
    class CNAB240
    {
        /// <summary>
        /// Source of every record; assigned only in the constructor and read by every builder.
        /// </summary>
        MV_RemessaPagamento _remessaPagamento;
        /// <summary>
        /// Records written so far, header and trailers included. GerarHeader and GerarTrailer add
        /// one each and GerarTrailerLote adds a whole lot, so the file trailer reports the full
        /// count.
        /// </summary>
        int _totalRegistrosArquivo;
        /// <summary>
        /// Lots opened so far. It doubles as the current lot number stamped on segments and the lot
        /// trailer, and as the lot count in the file trailer.
        /// </summary>
        int _totalLotesArquivo;
        /// <summary>
        /// Detail segments in the current lot; reset when each lot starts and incremented before
        /// each segment, so the first segment is numbered 1.
        /// </summary>
        int _sequencial;

        internal CNAB240(MV_RemessaPagamento remessaPagamento)
        {
            _remessaPagamento = remessaPagamento;
        }

        /// <summary>
        /// Returns the file with name, extension and content. For a TipoArquivo other than Sistema
        /// or Finnet, name and extension stay unset but content is still generated.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();
            try
            {
                switch (_remessaPagamento.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Example: on 5 March with SequenciaArquivo 7 the name is PG050307.REM;
                        // sequences above 99 print in full and lengthen the name.
                        arquivo.Nome = string.Format("PG{0:ddMM}{1:00}.REM", DateTime.Now, _remessaPagamento.SequenciaArquivo);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        // The bank number is padded to three digits, so 91 gives 091; the date
                        // uses ddMMyy and SequencialPagamentoFinnet follows it with no separator.
                        arquivo.Nome = string.Format("PGF.{0:000}.{1}.{2:ddMMyy}{3}.REM", _remessaPagamento.EmitenteBanco.NumeroBancoNomenclaturaFinnet, _remessaPagamento.EmitenteBanco.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaPagamento.SequencialPagamentoFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa();

            }
            catch (Exception eE)
            {
                // Any failure while building is rethrown as a plain Exception with the same
                // message, keeping the original as InnerException.
                throw new Exception(eE.Message, eE);
            }
            return arquivo;
        }

        /// <summary>
        /// Resets the file counters, so the same instance can rebuild the content, then groups the
        /// titles. Lots are written in the fixed order 30, 31, 45, 47, 11; an empty group writes no
        /// lot and takes no lot number.
        /// </summary>
        private string GerarRemessa()
        {
            StringBuilder remessa = new StringBuilder();
            _totalRegistrosArquivo = 0;
            _totalLotesArquivo = 0;

            List<MV_Titulo> titulosMesmaInst = new List<MV_Titulo>();
            List<MV_Titulo> titulosOutrasInst = new List<MV_Titulo>();
            List<MV_Titulo> titulosTED = new List<MV_Titulo>();
            List<MV_Titulo> titulosPIX = new List<MV_Titulo>();
            List<MV_Titulo> titulosConcessionariasTributos = new List<MV_Titulo>();

            foreach (MV_Titulo tituloPagar in _remessaPagamento.Titulos)
            {
                // PIX transfers go to the lot coded 45 and PIX QR codes to the lot coded 47 before
                // any barcode is looked at, so their barcode plays no part in grouping.
                if (tituloPagar.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    titulosTED.Add(tituloPagar);
                    continue;
                }
                else if (tituloPagar.FormaLancamento == FormaLancamento.PIXQRCode)
                {
                    titulosPIX.Add(tituloPagar);
                    continue;
                }

                // A barcode whose first three digits equal the bank number goes to lot 30; with
                // bank 91 a barcode starting 091 matches. This test runs before the type check, so
                // such a barcode lands in lot 30 even when it is ConcessionariasTributos; the
                // remaining ConcessionariasTributos titles go to lot 11 and all others to lot 31.
                if (ConversorHelper.Int(TextoHelper.Substring(tituloPagar.CodigoBarras, 0, 3)) == _remessaPagamento.EmitenteBanco.NumeroBanco)
                    titulosMesmaInst.Add(tituloPagar);
                else if (tituloPagar.TipoCodigoBarrasPagamento == TipoCodigoBarrasPagamento.ConcessionariasTributos)
                {
                    titulosConcessionariasTributos.Add(tituloPagar);
                }
                else
                    titulosOutrasInst.Add(tituloPagar);
            }

            // Header and trailer use AppendLine and each lot already ends with a line break, so
            // every record, the last included, ends its own line.
            remessa.AppendLine(GerarHeader());

            if (titulosMesmaInst.Count > 0)
                remessa.Append(GerarLote(titulosMesmaInst, "30"));

            if (titulosOutrasInst.Count > 0)
                remessa.Append(GerarLote(titulosOutrasInst, "31"));

            if (titulosTED.Count > 0)
                remessa.Append(GerarLote(titulosTED, "45"));

            if (titulosPIX.Count > 0)
                remessa.Append(GerarLote(titulosPIX, "47"));

            if (titulosConcessionariasTributos.Count > 0)
                remessa.Append(GerarLoteConcessionariasTributos(titulosConcessionariasTributos, "11"));

            remessa.AppendLine(GerarTrailer());

            return remessa.ToString();
        }

        #region Header
        /// <summary>
        /// Builds the file header and counts it as the first record of the file.
        /// </summary>
        private string GerarHeader()
        {
            StringBuilder linha = new StringBuilder();
            MV_EmitenteBanco eb = _remessaPagamento.EmitenteBanco;

            _totalRegistrosArquivo++;

            linha.AppendFormat("{0:000}", eb.NumeroBanco);
            linha.Append("0000");
            linha.Append("0");
            linha.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));

            // Person type: a document of up to 11 characters is written as 1, anything longer as
            // 2. A null Emi_CNPJ makes the lifted comparison false, so it also yields 2.
            if (eb.Emi_CNPJ?.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");

            // Numeric fields are right-aligned and zero-padded, text fields left-aligned and
            // space-padded, and names are stripped of accents and upper-cased.
            linha.Append(FuncoesHelper.FormataCampo(eb.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(eb.Convenio, 20, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(eb.Agencia, 5, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(eb.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(eb.Conta, 12, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(eb.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            linha.Append(" ");
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(eb.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            linha.Append("1");//Remessa
            linha.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            linha.AppendFormat("{0:HHmmss}", DateTime.Now);
            // SequenciaArquivo is padded to six digits here, whereas the Sistema file name shows
            // it with at least two.
            linha.AppendFormat("{0:000000}", _remessaPagamento.SequenciaArquivo);
            linha.Append("103");
            linha.Append("00000");
            linha.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return linha.ToString();
        }
        #endregion
        #region Lotes

        /// <summary>
        /// Resets the segment counter, then writes the lot header (which opens a new lot number),
        /// the details and the lot trailer. This order makes all three carry the same lot number.
        /// </summary>
        private string GerarLote(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder retorno = new StringBuilder();

            _sequencial = 0;
            retorno.AppendLine(GerarHeaderLote(formaPagamento));
            retorno.Append(GerarDetalhe(titulos));
            retorno.AppendLine(GerarTrailerLote(titulos));

            return retorno.ToString();
        }

        /// <summary>
        /// Same sequence as GerarLote but writes one segment O per title; used only for the lot
        /// coded 11.
        /// </summary>
        private string GerarLoteConcessionariasTributos(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder retorno = new StringBuilder();

            _sequencial = 0;
            retorno.AppendLine(GerarHeaderLote(formaPagamento));
            retorno.Append(GerarDetalheConcessionariasTributos(titulos));
            retorno.AppendLine(GerarTrailerLote(titulos));

            return retorno.ToString();
        }

        /// <summary>
        /// Opens a new lot by incrementing _totalLotesArquivo, so the first lot is 0001. This
        /// record is not added to _totalRegistrosArquivo here; GerarTrailerLote counts it.
        /// </summary>
        private string GerarHeaderLote(string formaPagamento)
        {
            StringBuilder linha = new StringBuilder();
            MV_EmitenteBanco eb = _remessaPagamento.EmitenteBanco;

            _totalLotesArquivo++;

            linha.AppendFormat("{0:000}", eb.NumeroBanco);
            linha.AppendFormat("{0:0000}", _totalLotesArquivo);
            linha.Append("1");
            linha.Append("C");
            linha.Append("20");
            // The lot code chosen by GerarRemessa (30, 31, 45, 47 or 11) goes right after the
            // fixed service fields.
            linha.Append(formaPagamento);
            linha.Append("040");
            linha.Append(" ");

            if (eb.Emi_CNPJ?.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");

            linha.Append(FuncoesHelper.FormataCampo(eb.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(eb.Convenio, 20, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(eb.Agencia, 5, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(eb.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(eb.Conta, 12, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(eb.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            linha.Append(" ");
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_Endereco), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(eb.Emi_Numero, 5, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_Complemento), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_Cidade), 20, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(eb.Emi_CEP), 8, "0", AlinhametoValor.Direita));
            // Emi_Estado is appended unpadded, so the record width depends on it holding exactly
            // two characters.
            linha.Append(eb.Emi_Estado);
            linha.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));

            return linha.ToString();
        }

        /// <summary>
        /// Writes a J and a J52 for every title, plus a segment B for PIX transfers. Only lot 45
        /// holds PIX transfers, so each title there takes three records; elsewhere it takes two.
        /// </summary>
        private string GerarDetalhe(List<MV_Titulo> titulos)
        {
            StringBuilder retorno = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                retorno.AppendLine(GerarDetalheSegmentoJ(titulo));
                retorno.AppendLine(GerarDetalheSegmentoJ52(titulo));
                if (titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    retorno.AppendLine(GerarDetalheSegmentoB(titulo));
                }
            }

            return retorno.ToString();
        }

        private string GerarDetalheConcessionariasTributos(List<MV_Titulo> titulos)
        {
            StringBuilder retorno = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                retorno.AppendLine(GerarDetalheSegmentoO(titulo));
            }

            return retorno.ToString();
        }

        /// <summary>
        /// Carries the barcode, due date and amounts of one title, numbered by the shared
        /// _sequencial.
        /// </summary>
        private string GerarDetalheSegmentoJ(MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            MV_EmitenteBanco eb = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", eb.NumeroBanco);
            linha.AppendFormat("{0:0000}", _totalLotesArquivo);
            linha.Append("3");
            linha.AppendFormat("{0:00000}", _sequencial);
            linha.Append("J");
            linha.Append("0");
            // A blank instruction code becomes 00; a set code is written as given, so it must
            // already be two characters.
            if (string.IsNullOrWhiteSpace(eb.CodigoInstrucaoMovimentoPagamento))
                linha.Append("00");
            else
                linha.Append(eb.CodigoInstrucaoMovimentoPagamento);
            linha.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);
            // Amounts are rounded to cents and scaled to a 15-digit integer: 1234.56 becomes
            // 000000000123456.
            linha.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100);
            linha.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorDesconto, 2) * 100);
            linha.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorAcrescimo, 2) * 100);
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);
            linha.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100);
            linha.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); //SISBAN
            // NumeroSequencia is the caller's own reference, left-aligned in 20 characters.
            linha.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
            linha.Append("09");
            linha.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));

            return linha.ToString();
        }

        /// <summary>
        /// Carries the emitter and supplier documents and names. It shares _sequencial with segment
        /// J, so a title's J and J52 get consecutive numbers.
        /// </summary>
        private string GerarDetalheSegmentoJ52(MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            MV_EmitenteBanco eb = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", eb.NumeroBanco);
            linha.AppendFormat("{0:0000}", _totalLotesArquivo);
            linha.Append("3");
            linha.AppendFormat("{0:00000}", _sequencial);
            linha.Append("J");
            linha.Append(" ");
            linha.Append("00"); //FIXO
            linha.Append("52");//FIXO
            if (eb.Emi_CNPJ?.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");
            // Documents here take 15 digits, one more than in the headers; an 11-digit CPF gets
            // four leading zeros.
            linha.Append(FuncoesHelper.FormataCampo(eb.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            if (titulo.FornecedorCNPJCPF?.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // For PIX-format titles the tail holds PixPagamento in 77 characters plus 32 blanks.
            // Otherwise it repeats the emitter's type, document and name plus 53 blanks; both
            // branches come to 109 characters.
            if (titulo.FormatoPagamento == FormatoPagamento.Pix)
            {
                linha.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda));
                linha.Append(FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita));
            }
            else
            {
                if (eb.Emi_CNPJ?.Length <= 11)
                    linha.Append("1");
                else
                    linha.Append("2");
                linha.Append(FuncoesHelper.FormataCampo(eb.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
                linha.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(eb.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
                linha.Append(FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita));
            }

            return linha.ToString();
        }

        /// <summary>
        /// Carries the PIX key of a transfer and follows that title's J and J52.
        /// </summary>
        private string GerarDetalheSegmentoB(MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            MV_EmitenteBanco eb = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", eb.NumeroBanco);
            linha.AppendFormat("{0:0000}", _totalLotesArquivo);
            linha.Append("3");
            linha.AppendFormat("{0:00000}", _sequencial);
            linha.Append("B");
            // A missing TipoChavePIX is treated as CPFCNPJ, and the key type's id is padded to two
            // digits.
            linha.Append(FuncoesHelper.FormataCampo(EnumHelper.RetornaIdDoEnumerado(titulo.TipoChavePIX.GetValueOrDefault(TipoChavePIX.CPFCNPJ)).ToString(), 2, "0", AlinhametoValor.Direita));
            linha.Append(" ");
            // Emi_CNPJ must not be null here, since Length is read directly.
            if (eb.Emi_CNPJ.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(eb.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita));
            // PixPagamento holds the key and takes 100 left-aligned characters.
            linha.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));

            return linha.ToString();
        }

        /// <summary>
        /// Pays a concessionaire or tax barcode, padded to 48 digits rather than the 44 used by
        /// segment J.
        /// </summary>
        private string GerarDetalheSegmentoO(MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            MV_EmitenteBanco eb = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", eb.NumeroBanco);
            linha.AppendFormat("{0:0000}", _totalLotesArquivo);
            linha.Append("3");
            linha.AppendFormat("{0:00000}", _sequencial);
            linha.Append("O");
            linha.Append("000");
            linha.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita));
            var nomeFornecedor = TextoHelper.RemoveAcentos(titulo.FornecedorNome);
            linha.Append(FuncoesHelper.FormataCampo(nomeFornecedor.ToUpper(), 30, " ", AlinhametoValor.Esquerda));
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);
            linha.Append("REA");
            linha.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); // SISBAN
            // The title and payment amounts use the same cents scaling as segment J; discount and
            // addition are not written in this segment.
            linha.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100);
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);
            linha.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100);
            linha.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));

            return linha.ToString();
        }
        #endregion
        #region Trailers
        /// <summary>
        /// The record count is _sequencial plus 2 for the lot header and this trailer. Two titles
        /// in lot 30 give four segments, so 000006, and those six are added to the file total.
        /// </summary>
        private string GerarTrailerLote(List<MV_Titulo> titulos)
        {
            StringBuilder linha = new StringBuilder();

            linha.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);
            linha.AppendFormat("{0:0000}", _totalLotesArquivo);
            linha.Append("5");
            linha.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            linha.AppendFormat("{0:000000}", _sequencial + 2);
            // Sums ValorPagamento of the lot's titles, rounds to cents and prints 18 digits: 10.00
            // and 5.50 give 000000000000001550.
            linha.AppendFormat("{0:000000000000000000}", ConversorHelper.Round(titulos.Sum(x => x.ValorPagamento), 2) * 100);
            linha.Append(FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 165, " ", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));

            _totalRegistrosArquivo += _sequencial + 2;

            return linha.ToString();
        }

        /// <summary>
        /// Counts itself before writing, so the total covers the file header, every lot and this
        /// trailer: one lot of two titles gives 1 + 6 + 1 = 8.
        /// </summary>
        private string GerarTrailer()
        {
            StringBuilder linha = new StringBuilder();

            _totalRegistrosArquivo++;

            linha.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);
            linha.Append("9999");
            linha.Append("9");
            linha.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // By now _totalLotesArquivo equals the number of lots written, since each
            // GerarHeaderLote call added one.
            linha.AppendFormat("{0:000000}", _totalLotesArquivo);
            linha.AppendFormat("{0:000000}", _totalRegistrosArquivo);
            linha.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return linha.ToString();
        }
        #endregion
    }
}
