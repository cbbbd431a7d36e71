/*
 * Builds the text and name of a payment remittance file from one MV_RemessaPagamento. Gerar
 * chooses the file name, then GerarRemessa sorts the titles into up to five groups. It writes a
 * file header, one batch per non-empty group, and a file trailer. Each batch is a batch header,
 * its detail segments and a batch trailer. Three counter fields, shared by all these methods, hold
 * the file's record count, the current batch number and the record number within the batch. For
 * that reason the methods have to run in the order GerarRemessa calls them.
 */
using Jalritor.Boleto;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento.Remessa.Banrisul.Layouts
{
    /// <summary>
    /// The counters are instance state, so two generations running at the same time on one instance
    /// would share them.
    /// </summary>
    internal class CNAB240
    {
        /// <summary>
        /// Read by every method here and never modified.
        /// </summary>
        private MV_RemessaPagamento _remessaPagamento;
        /// <summary>
        /// Running count of all records in the file: the file header, each batch's header, segments
        /// and trailer, and the file trailer. The file trailer prints it.
        /// </summary>
        private int _totalRegistrosArquivo;
        /// <summary>
        /// Number of batches opened so far. It also serves as the current batch number stamped on
        /// every record of that batch.
        /// </summary>
        private int _totalLotesArquivo;
        /// <summary>
        /// Record number within the current batch. The first segment is 1, and the value goes back
        /// to 0 whenever a batch starts.
        /// </summary>
        private int _sequencial;

        internal CNAB240(MV_RemessaPagamento remessaPagamento)
        {
            _remessaPagamento = remessaPagamento;
        }

        /// <summary>
        /// Returns the name, extension and content. Any exception is rethrown as a plain Exception
        /// with the same message, keeping the original as the inner exception.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                // Only Sistema and Finnet set a name and extension. For any other TipoArquivo they
                // are not set here, but the content is still generated.
                switch (_remessaPagamento.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name is PG, today's day and month, and the sequence padded to two
                        // digits. SequenciaArquivo 7 ends the name in 07.REM, and values above 99
                        // print all their digits.
                        arquivo.Nome = string.Format("PG{0:ddMM}{1:00}.REM", DateTime.Now, _remessaPagamento.SequenciaArquivo);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        // Example: bank number 41, account 123456 and Finnet sequence 3 give
                        // PGF.041.123456, then today's ddMMyy, then 3.REM. The sequence is not
                        // padded.
                        arquivo.Nome = string.Format("PGF.{0:000}.{1}.{2:ddMMyy}{3}.REM",
                            _remessaPagamento.EmitenteBanco.NumeroBancoNomenclaturaFinnet,
                            _remessaPagamento.EmitenteBanco.ContaCedenteNomenclaturaFinnet,
                            DateTime.Now,
                            _remessaPagamento.SequencialPagamentoFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;

                }
                arquivo.Conteudo = GerarRemessa();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa()
        {
            StringBuilder stb = new StringBuilder();
            // Reset so that a second call on the same instance restarts the file's record and
            // batch numbering.
            _totalRegistrosArquivo = 0;
            _totalLotesArquivo = 0;
            List<MV_Titulo> titulosBanrisul = new List<MV_Titulo>();
            List<MV_Titulo> titulosOutrosBancos = new List<MV_Titulo>();
            List<MV_Titulo> titulosTransfrenciaPIX = new List<MV_Titulo>();
            List<MV_Titulo> titulosPagamentoQRCodePIX = new List<MV_Titulo>();
            List<MV_Titulo> titulosPagamentoConcessionariaTributos = new List<MV_Titulo>();

            // Each title goes into exactly one group, and the order of the tests decides which.
            // The PIX form comes first, whatever the barcode. Next is a barcode prefix matching
            // the emitter's bank, then utility and tax barcodes. Anything left counts as another
            // bank's bill.
            foreach (MV_Titulo titulo in _remessaPagamento.Titulos)
            {
                if (titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    titulosTransfrenciaPIX.Add(titulo);
                    continue;
                }
                if (titulo.FormaLancamento == FormaLancamento.PIXQRCode)
                {
                    titulosPagamentoQRCodePIX.Add(titulo);
                    continue;
                }
                // Compares the first three barcode characters, converted by ConversorHelper.Int,
                // with the emitter's NumeroBanco. A prefix that converts to 41 matches bank 41.
                if (Evvavex.Util.ConversorHelper.Int(Evvavex.Util.TextoHelper.Substring(titulo.CodigoBarras, 0, 3)) == _remessaPagamento.EmitenteBanco.NumeroBanco)
                    titulosBanrisul.Add(titulo);
                else if(titulo.TipoCodigoBarrasPagamento == TipoCodigoBarrasPagamento.ConcessionariasTributos)
                {
                    titulosPagamentoConcessionariaTributos.Add(titulo);
                }
                else
                    titulosOutrosBancos.Add(titulo);

            }

            // The header comes first, then the batches in a fixed order: 30, 31, 45, 47, then 11.
            // Each batch gets its number as it is written, so skipping an empty group keeps the
            // numbers contiguous.
            stb.AppendLine(GerarHeader());
            if (titulosBanrisul.Count > 0)
                stb.Append(GerarLote(titulosBanrisul, "30"));
            if (titulosOutrosBancos.Count > 0)
                stb.Append(GerarLote(titulosOutrosBancos, "31"));
            if (titulosTransfrenciaPIX.Count > 0)
                stb.Append(GerarLote(titulosTransfrenciaPIX, "45"));
            if (titulosPagamentoQRCodePIX.Count > 0)
                stb.Append(GerarLote(titulosPagamentoQRCodePIX, "47"));
            // Utility and tax bills use form code "11" and get their own batch built from O
            // segments.
            if (titulosPagamentoConcessionariaTributos.Count > 0)
                stb.Append(GerarLoteConcessionariasTributos(titulosPagamentoConcessionariaTributos, "11"));
            // Must come last, because it prints the totals built up by the header and every batch
            // above.
            stb.AppendLine(GerarTrailer());

            return stb.ToString();
        }
        private string GerarHeader()
        {
            StringBuilder stb = new StringBuilder();
            MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
            // The file header counts as the first record of the file.
            _totalRegistrosArquivo++;

            stb.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
            stb.Append("0000");
            stb.Append("0");
            stb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // Document kind is 1 when Emi_CNPJ has at most 11 characters, otherwise 2. A null
            // Emi_CNPJ also gives 2, because the lifted comparison with null is false. The same
            // rule recurs in the batch header and segment J52.
            if (emitenteBanco.Emi_CNPJ?.Length <= 11)
                stb.Append("1");
            else
                stb.Append("2");
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Convenio, 20, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Agencia, 5, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Conta, 12, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            stb.Append(" ");
            // The name has accents removed, is fitted to 30 columns by FormataCampo, and is
            // upper-cased after formatting.
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.Append(FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(emitenteBanco.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            stb.Append("1");
            stb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            stb.AppendFormat("{0:HHmmss}", DateTime.Now);
            stb.AppendFormat("{0:000000}", _remessaPagamento.SequenciaArquivo);
            stb.Append("107");
            stb.Append("00000");
            stb.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));
            return stb.ToString();
        }

        /// <summary>
        /// Resets the in-batch record number before writing. The batch trailer then relies on
        /// _sequencial counting exactly the segments GerarDetalhe wrote.
        /// </summary>
        private string GerarLote(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder stb = new StringBuilder();
            _sequencial = 0;
            stb.AppendLine(GerarHeaderLote(formaPagamento));
            stb.Append(GerarDetalhe(titulos));
            stb.AppendLine(GerarTrailerLote(titulos));
            return stb.ToString();
        }

        /// <summary>
        /// Same shape as GerarLote, but writes one O segment per title instead of J, J52 and B
        /// segments.
        /// </summary>
        private string GerarLoteConcessionariasTributos(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder stb = new StringBuilder();
            _sequencial = 0;
            stb.AppendLine(GerarHeaderLote(formaPagamento));
            stb.Append(GerarDetalheConcessionariasTributos(titulos));
            stb.AppendLine(GerarTrailerLote(titulos));
            return stb.ToString();
        }
        private string GerarHeaderLote(string formaPagamento)
        {
            StringBuilder stb = new StringBuilder();
            MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
            // Opening a batch increments the batch counter, and that gives this header, its
            // segments and its trailer their batch number. For example, the second non-empty group
            // is numbered 0002.
            _totalLotesArquivo++;

            stb.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
            stb.AppendFormat("{0:0000}", _totalLotesArquivo);
            stb.Append("1");
            stb.Append("C");
            stb.Append("20");
            // The two-character form code chosen in GerarRemessa is written as is.
            stb.Append(formaPagamento);
            stb.Append("107");
            stb.Append(" ");
            if (emitenteBanco.Emi_CNPJ?.Length <= 11)
                stb.Append("1");
            else
                stb.Append("2");
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Convenio, 20, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Agencia, 5, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Conta, 12, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            stb.Append(" ");
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_Endereco), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_Numero, 5, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_Complemento), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_Cidade), 20, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.SomenteNumeros(emitenteBanco.Emi_CEP), 8, "0", AlinhametoValor.Direita));
            // Emi_Estado is appended without padding, so it must already have the expected width
            // for the later columns to line up.
            stb.Append(emitenteBanco.Emi_Estado);
            stb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
            return stb.ToString();
        }

        /// <summary>
        /// Each title writes J, then J52, and also B when it is a PIX transfer. A title therefore
        /// adds two or three records to _sequencial.
        /// </summary>
        private string GerarDetalhe(List<MV_Titulo> titulos)
        {
            StringBuilder stb = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                stb.AppendLine(GerarDetalheSegmentoJ(titulo));
                stb.AppendLine(GerarDetalheSegmentoJ52(titulo));
                // Only titles in the PIX-transfer group reach this branch, since GerarRemessa puts
                // every PIXTransferencia title there.
                if (titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    stb.AppendLine(GerarDetalheSegmentoB(titulo));
                }
            }
            return stb.ToString();
        }

        /// <summary>
        /// One O segment per title, each advancing _sequencial by one.
        /// </summary>
        private string GerarDetalheConcessionariasTributos(List<MV_Titulo> titulos)
        {
            StringBuilder stb = new StringBuilder();
            foreach (MV_Titulo titulo in titulos)
            {
                stb.AppendLine(GerarDetalheSegmentoO(titulo));
            }
            return stb.ToString();
        }
        private string GerarDetalheSegmentoJ(MV_Titulo titulo)
        {
            StringBuilder stb = new StringBuilder();
            MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
            // Every segment increments _sequencial before printing it. The first J of a batch is
            // 00001, and its J52 follows as 00002.
            _sequencial++;

            stb.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
            stb.AppendFormat("{0:0000}", _totalLotesArquivo);
            stb.Append("3");
            stb.AppendFormat("{0:00000}", _sequencial);
            stb.Append("J");
            stb.Append("0");
            // The movement instruction defaults to 00 when CodigoInstrucaoMovimentoPagamento is
            // blank. A set value is appended without padding.
            if (string.IsNullOrWhiteSpace(emitenteBanco.CodigoInstrucaoMovimentoPagamento))
                stb.Append("00");
            else
                stb.Append(emitenteBanco.CodigoInstrucaoMovimentoPagamento);
            // The barcode is right-aligned and zero-filled to 44 columns.
            stb.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(titulo.FornecedorNome), 30, " ", AlinhametoValor.Esquerda).ToUpper());
            stb.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);
            // Amounts are written in cents in 15 digits. For example, ValorTitulo 1234.5 becomes
            // 123450 and prints as 000000000123450.
            stb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(titulo.ValorTitulo, 2) * 100);
            stb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(titulo.ValorDesconto, 2) * 100);
            stb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(titulo.ValorAcrescimo, 2) * 100);
            // The payment date and amount come from DataPagamento and ValorPagamento, separate
            // from the due date and the face value above.
            stb.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);
            stb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(titulo.ValorPagamento, 2) * 100);
            stb.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
            stb.Append("09");
            stb.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
            return stb.ToString();
        }
        private string GerarDetalheSegmentoJ52(MV_Titulo titulo)
        {
            StringBuilder stb = new StringBuilder();
            MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
            _sequencial++;

            stb.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
            stb.AppendFormat("{0:0000}", _totalLotesArquivo);
            stb.Append("3");
            stb.AppendFormat("{0:00000}", _sequencial);
            stb.Append("J");
            stb.Append(" ");
            stb.Append("00");
            stb.Append("52");
            // Payer block: the emitter's document kind, number and name. The number takes 15
            // columns here, against 14 in the headers.
            if (emitenteBanco.Emi_CNPJ?.Length <= 11)
                stb.Append("1");
            else
                stb.Append("2");
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Beneficiary block: the supplier's CPF/CNPJ, using the same 11-character rule for the
            // kind digit.
            if (titulo.FornecedorCNPJCPF?.Length <= 11)
                stb.Append("1");
            else
                stb.Append("2");
            stb.Append(FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(titulo.FornecedorNome), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Both branches fill the same width. The PIX key takes 77 + 32 columns, and the
            // repeated emitter data takes 1 + 15 + 40 + 53, which is 109 in each case.
            if (titulo.FormatoPagamento == FormatoPagamento.Pix)
            {
                stb.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda));
                stb.Append(FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita));
            }
            else
            {
                if (emitenteBanco.Emi_CNPJ?.Length <= 11)
                    stb.Append("1");
                else
                    stb.Append("2");
                stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
                stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
                stb.Append(FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita));
            }
            return stb.ToString();
        }
        private string GerarDetalheSegmentoB(MV_Titulo titulo)
        {
            StringBuilder stb = new StringBuilder();
            MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
            // Written only for PIX transfers. It follows the J52 of the same title and takes the
            // next record number.
            _sequencial++;

            stb.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
            stb.AppendFormat("{0:0000}", _totalLotesArquivo);
            stb.Append("3");
            stb.AppendFormat("{0:00000}", _sequencial);
            stb.Append("B");
            // The key type is the enum's id from EnumHelper, zero-padded to two digits. CPFCNPJ is
            // used when TipoChavePIX is null.
            stb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(titulo.TipoChavePIX.GetValueOrDefault(TipoChavePIX.CPFCNPJ)).ToString(), 2, "0", AlinhametoValor.Direita));
            stb.Append(" ");
            // Here Emi_CNPJ is read without ?., so it must be non-null when a PIX-transfer batch
            // is written.
            if (emitenteBanco.Emi_CNPJ.Length <= 11)
                stb.Append("1");
            else
                stb.Append("2");
            stb.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita));
            // PixPagamento is written left-aligned in 100 columns.
            stb.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            return stb.ToString();
        }
        private string GerarDetalheSegmentoO(MV_Titulo titulo)
        {
            StringBuilder stb = new StringBuilder();
            MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
            _sequencial++;

            stb.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
            stb.AppendFormat("{0:0000}", _totalLotesArquivo);
            stb.Append("3");
            stb.AppendFormat("{0:00000}", _sequencial);
            stb.Append("O");
            stb.Append("000");
            // The barcode field is 48 columns wide here, against 44 in segment J.
            stb.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita));

            string nome = Evvavex.Util.TextoHelper.RemoveAcentos(titulo.FornecedorNome);
            stb.Append(FuncoesHelper.FormataCampo(nome.ToUpper(), 30, " ", AlinhametoValor.Esquerda));
            stb.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);
            stb.Append("REA");
            stb.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita));
            // Face value and payment amount are written in cents in 15 digits, as in segment J.
            stb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(titulo.ValorTitulo, 2) * 100);
            stb.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);
            stb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(titulo.ValorPagamento, 2) * 100);
            stb.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
            return stb.ToString();
        }

        private string GerarTrailerLote(List<MV_Titulo> titulos)
        {
            StringBuilder stb = new StringBuilder();

            stb.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);
            stb.AppendFormat("{0:0000}", _totalLotesArquivo);
            stb.Append("5");
            stb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // The batch record count is the segments plus the batch header and trailer. Two titles
            // in the same-bank batch give _sequencial 4 and print 000006.
            stb.AppendFormat("{0:000000}", _sequencial + 2);
            // The total is the sum of ValorPagamento over the batch's titles, in cents and 18
            // digits. For example, 100.00 and 50.25 sum to 150.25 and print ending in 15025.
            stb.AppendFormat("{0:000000000000000000}", Evvavex.Util.ConversorHelper.Round(titulos.Sum(x => x.ValorPagamento), 2) * 100);
            stb.Append(FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 165, " ", AlinhametoValor.Direita));
            stb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));

            // Adds this batch's records to the file total. With only that one batch, the file
            // trailer would show 1 + 6 + 1 = 8.
            _totalRegistrosArquivo += _sequencial + 2;
            return stb.ToString();
        }
        private string GerarTrailer()
        {
            StringBuilder stb = new StringBuilder();
            // The trailer counts itself before printing, so the printed total includes it.
            _totalRegistrosArquivo++;

            stb.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);
            stb.Append("9999");
            stb.Append("9");
            stb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // The number of batches written, which is also the last batch number used.
            stb.AppendFormat("{0:000000}", _totalLotesArquivo);
            stb.AppendFormat("{0:000000}", _totalRegistrosArquivo);
            stb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            stb.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));
            return stb.ToString();
        }
    }
}
