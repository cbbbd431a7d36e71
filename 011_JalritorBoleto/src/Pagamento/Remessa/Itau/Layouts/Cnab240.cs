/*
 * Builds a payment remittance as fixed-width 240-column CNAB 240 records from an
 * MV_RemessaPagamento. Gerar names the file according to TipoArquivo and calls GerarRemessa.
 * GerarRemessa sorts the titles into five groups and writes the file header, then one batch for
 * each group that has titles, then the file trailer. Each batch is a batch header, its detail
 * segments and a batch trailer. The three counter fields are shared by all these methods, so the
 * call order matters: a batch header raises the lot number that its details and trailer then
 * reuse, details raise _sequencial, and the batch trailer adds its batch's record count to the
 * file total that the file trailer writes.
 */
using Evvavex.Util;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento.Remessa.Itau.Layouts
{
    internal class CNAB240
    {
        #region Inicialização serviço

        /// <summary>
        /// Source of the titles and of the emitter bank data that every record reads.
        /// </summary>
        MV_RemessaPagamento _remessaPagamento;
        /// <summary>
        /// Running record count for the whole file. The file header adds 1, each batch trailer adds
        /// _sequencial + 2, and the file trailer adds 1. For example, one batch of two boleto
        /// titles writes J and J52 for each title, so _sequencial is 4 and the batch adds 6; the
        /// total is 1 + 6 + 1 = 8.
        /// </summary>
        int _totalRegistrosArquivo;
        /// <summary>
        /// Incremented by each batch header. The current value is written as the batch number in
        /// columns 004-007 of that batch's records, and the file trailer writes the final value as
        /// the batch count.
        /// </summary>
        int _totalLotesArquivo;
        /// <summary>
        /// Record number inside the current batch. It is reset to 0 when a batch starts and raised
        /// by each segment method before that segment is written.
        /// </summary>
        int _sequencial;

        /// <summary>
        /// Only stores the input. Nothing is generated until Gerar is called.
        /// </summary>
        internal CNAB240(MV_RemessaPagamento remessaPagamento)
        {
            this._remessaPagamento = remessaPagamento;
        }

        /// <summary>
        /// Sets the name and extension first, then the content. A TipoArquivo other than Sistema or
        /// Finnet leaves Nome and Extensao unset, but the content is still generated.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                switch (this._remessaPagamento.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // For example, SequenciaArquivo 7 on 5 March gives "PG" + "0503" + "07" =
                        // PG050307.TXT.
                        arquivo.Nome = string.Format("PG{0:ddMM}{1:00}.TXT", DateTime.Now, this._remessaPagamento.SequenciaArquivo);
                        arquivo.Extensao = Extencion.TXT;
                        break;

                    case TipoArquivo.Finnet:
                        // The bank number is padded to three digits (1 gives "001"). It is
                        // followed by the account name, today's date as ddMMyy and
                        // SequencialPagamentoFinnet.
                        arquivo.Nome = string.Format("PGF.{0:000}.{1}.{2:ddMMyy}{3}.REM",
                            this._remessaPagamento.EmitenteBanco.NumeroBancoNomenclaturaFinnet,
                            this._remessaPagamento.EmitenteBanco.ContaCedenteNomenclaturaFinnet,
                            DateTime.Now,
                            this._remessaPagamento.SequencialPagamentoFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                // If any record builder throws, control goes to the catch block and no file is
                // returned.
                arquivo.Conteudo = this.GerarRemessa();
            }
            catch (Exception ex)
            {
                // The new exception keeps the same message and carries the original as
                // InnerException.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        #endregion Inicialização serviço

        #region Funções auxiliares a geração do arquivo

        /// <summary>
        /// Classification order decides each title's batch. PIX transfer and PIX QR code are
        /// checked first, so a PIX title never lands in the boleto group even when its barcode
        /// prefix matches. Next, a barcode whose first three digits equal NumeroBanco goes to the
        /// boleto group. Then concessionárias/tributos titles are separated, and every remaining
        /// title goes to the titulosTed group.
        /// </summary>
        private string GerarRemessa()
        {
            StringBuilder remessa = new StringBuilder();

            // Reset here because both totals are accumulated by the header and batch trailers and
            // must start from zero for each file. _sequencial is reset per batch instead.
            this._totalRegistrosArquivo = 0;
            this._totalLotesArquivo = 0;

            List<MV_Titulo> titulosBoleto = new List<MV_Titulo>();
            List<MV_Titulo> titulosTed = new List<MV_Titulo>();
            List<MV_Titulo> titulosPIXTransferencia = new List<MV_Titulo>();
            List<MV_Titulo> titulosPIXQRCode = new List<MV_Titulo>();
            List<MV_Titulo> titulosConcessionariasTributos = new List<MV_Titulo>();

            foreach (MV_Titulo titulo in this._remessaPagamento.Titulos)
            {
                if (titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    titulosPIXTransferencia.Add(titulo);
                }
                else if (titulo.FormaLancamento == FormaLancamento.PIXQRCode)
                {
                    titulosPIXQRCode.Add(titulo);
                }
                else if (ConversorHelper.Int(TextoHelper.Substring(titulo.CodigoBarras, 0, 3)) == this._remessaPagamento.EmitenteBanco.NumeroBanco)
                    titulosBoleto.Add(titulo);
                else if (titulo.TipoCodigoBarrasPagamento == TipoCodigoBarrasPagamento.ConcessionariasTributos)
                {
                    titulosConcessionariasTributos.Add(titulo);
                }
                else
                    titulosTed.Add(titulo);
            }

            // Written first so that it is record one. GerarHeader also adds itself to
            // _totalRegistrosArquivo.
            remessa.AppendLine(this.GerarHeader());

            // Empty groups produce no batch, so batch numbers stay consecutive. Batches are always
            // written in the order 30, 31, 45, 47, then the concessionárias batch.
            if (titulosBoleto.Count > 0)
                remessa.Append(this.GerarLote(titulosBoleto, "30"));

            if (titulosTed.Count > 0)
                remessa.Append(this.GerarLote(titulosTed, "31"));

            if (titulosPIXTransferencia.Count > 0)
                remessa.Append(this.GerarLote(titulosPIXTransferencia, "45"));

            if (titulosPIXQRCode.Count > 0)
                remessa.Append(this.GerarLote(titulosPIXQRCode, "47"));

            if (titulosConcessionariasTributos.Count > 0)
                remessa.Append(this.GerarLoteConcessionariasTributos(titulosConcessionariasTributos, "31"));

            // Must come last, because it reads the batch and record totals accumulated by
            // everything written before it.
            remessa.AppendLine(this.GerarTrailer());

            return remessa.ToString();
        }

        /// <summary>
        /// File header record: lot "0000" and record type "0". It raises the file record count by
        /// one for itself.
        /// </summary>
        private string GerarHeader()
        {
            StringBuilder header = new StringBuilder();

            MV_EmitenteBanco banco = this._remessaPagamento.EmitenteBanco;

            this._totalRegistrosArquivo++;

            header.AppendFormat("{0:000}", banco.NumeroBanco); //001 003
            header.Append("0000"); // 004 007 
            header.Append("0"); // 008 008

            header.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita)); //009 014

            header.Append("080"); //015 017

            // Inscription type is "1" when the document has at most 11 characters and "2"
            // otherwise. A null Emi_CNPJ makes the lifted comparison null <= 11 false, so "2" is
            // written.
            if (banco.Emi_CNPJ?.Length <= 11)
                header.Append("1"); //018 018
            else
                header.Append("2"); //018 018

            // Built by FormataCampo to width 14 with '0' fill.
            header.Append(FuncoesHelper.FormataCampo(banco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //019 032

            header.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita)); //033 052

            header.Append(FuncoesHelper.FormataCampo(banco.Agencia, 5, "0", AlinhametoValor.Direita)); //053 057

            header.Append(" "); //058 058

            header.Append(FuncoesHelper.FormataCampo(banco.Conta, 12, "0", AlinhametoValor.Direita)); //059 070

            header.Append(" "); //071 071

            header.Append(FuncoesHelper.FormataCampo(banco.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //072 072

            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //073 102

            header.Append(FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(banco.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //103 132

            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //133 142

            header.Append("1"); //143 143

            // Generation date and time come from the clock at the moment the file is built, not
            // from the remittance data.
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //144 151

            header.AppendFormat("{0:HHmmss}", DateTime.Now); //152 157

            header.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita)); //158 166

            header.Append("00000"); //167 171

            header.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita)); //172 240

            return header.ToString();
        }

        /// <summary>
        /// Resets _sequencial so that each batch numbers its details from 1. The header, details
        /// and trailer must run in this order, because the trailer reads the final _sequencial and
        /// the lot number set by the header.
        /// </summary>
        private string GerarLote(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder remessa = new StringBuilder();

            _sequencial = 0;

            remessa.AppendLine(this.GerarHeaderLote(formaPagamento));
            remessa.Append(this.GerarDetalhe(titulos));
            remessa.AppendLine(this.GerarTrailerLote(titulos));

            return remessa.ToString();
        }

        private string GerarLoteConcessionariasTributos(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder remessa = new StringBuilder();

            _sequencial = 0;

            remessa.AppendLine(this.GerarHeaderLote(formaPagamento));
            remessa.Append(this.GerarDetalheConcessionariasTributos(titulos));
            remessa.AppendLine(this.GerarTrailerLote(titulos));

            return remessa.ToString();
        }

        /// <summary>
        /// Increments the batch counter before writing, so the first batch is numbered 0001. The
        /// fixed values "1", "C" and "20" are followed by the form code passed in by GerarRemessa.
        /// </summary>
        private string GerarHeaderLote(string formaPagamento)
        {
            StringBuilder header = new StringBuilder();

            MV_EmitenteBanco banco = this._remessaPagamento.EmitenteBanco;

            this._totalLotesArquivo++;

            header.AppendFormat("{0:000}", banco.NumeroBanco); //001 003
            header.AppendFormat("{0:0000}", this._totalLotesArquivo); //004 007
            header.Append("1"); //008 008

            header.Append("C"); //009 009

            header.Append("20"); //010 011

            header.Append(formaPagamento); //012 013

            header.Append("040"); //014 016

            header.Append(" "); //017 017

            // Same rule as the file header: at most 11 characters gives "1", and a null or longer
            // document gives "2".
            if (banco.Emi_CNPJ?.Length <= 11)
                header.Append("1"); //018 018
            else
                header.Append("2"); //018 018

            header.Append(FuncoesHelper.FormataCampo(banco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //019 032

            header.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Direita)); //033 36

            header.Append(FuncoesHelper.FormataCampo(" ", 16, " ", AlinhametoValor.Direita)); //037 052

            header.Append(FuncoesHelper.FormataCampo(banco.Agencia, 5, "0", AlinhametoValor.Direita)); //053 057

            header.Append(" "); //058 058

            header.Append(FuncoesHelper.FormataCampo(banco.Conta, 12, "0", AlinhametoValor.Direita)); //059 070

            header.Append(" "); //071 071

            header.Append(FuncoesHelper.FormataCampo(banco.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //072 072

            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //073 102

            header.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita)); //103 142

            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_Endereco), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //143 172

            header.Append(FuncoesHelper.FormataCampo(banco.Emi_Numero, 5, " ", AlinhametoValor.Direita)); //173 177

            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_Complemento), 15, " ", AlinhametoValor.Esquerda).ToUpper()); //178 192

            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_Cidade), 20, " ", AlinhametoValor.Esquerda).ToUpper()); //193 212

            header.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(banco.Emi_CEP), 8, "0", AlinhametoValor.Direita)); //213 220
            // Appended without padding, so the line stays 240 columns only when Emi_Estado has
            // exactly two characters.
            header.Append(banco.Emi_Estado); //221 222

            header.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita)); //223 230

            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //231 240

            return header.ToString();
        }

        /// <summary>
        /// Each title yields a J and a J52 segment, plus a B segment for PIX transfers. For
        /// example, three PIX transfer titles produce nine detail records and leave _sequencial at
        /// 9.
        /// </summary>
        private string GerarDetalhe(List<MV_Titulo> titulos)
        {
            StringBuilder detalhe = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                detalhe.AppendLine(this.GerarDetalheSegmentoJ(titulo));

                detalhe.AppendLine(this.GerarDetalheSegmentoJ52(titulo));

                if (titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    detalhe.AppendLine(this.GerarDetalheSegmentoB(titulo));
                }
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// One segment O per title, so _sequencial ends equal to the number of titles.
        /// </summary>
        private string GerarDetalheConcessionariasTributos(List<MV_Titulo> titulos)
        {
            StringBuilder detalhe = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                detalhe.AppendLine(this.GerarDetalheSegmentoO(titulo));
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Payment detail built from the barcode. _sequencial is incremented before writing, so a
        /// batch's first detail is 00001.
        /// </summary>
        private string GerarDetalheSegmentoJ(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            MV_EmitenteBanco banco = this._remessaPagamento.EmitenteBanco;

            _sequencial++;

            detalhe.AppendFormat("{0:000}", banco.NumeroBanco); //001 003
            detalhe.AppendFormat("{0:0000}", this._totalLotesArquivo); //004 007
            detalhe.Append("3"); //008 008
            detalhe.AppendFormat("{0:00000}", this._sequencial); //009 013

            detalhe.Append("J"); //014 014

            detalhe.Append("0"); //015 015

            // A blank instruction code defaults to "00". Otherwise it is appended as is, so it
            // must be exactly two characters to keep columns 016-017 aligned.
            if (String.IsNullOrWhiteSpace(banco.CodigoInstrucaoMovimentoPagamento))
                detalhe.Append("00"); //016 017
            else
                detalhe.Append(banco.CodigoInstrucaoMovimentoPagamento); //016 017

            detalhe.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita)); //018 061

            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //062 091

            // Due date as ddMMyyyy in columns 092-099.
            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);

            // Amounts are written in cents. The value is rounded to 2 decimals, multiplied by 100
            // and formatted as 15 digits with no decimal part. For example, 1234.567 becomes
            // 1234.57, then 123457, written as "000000000123457".
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100); //100 114

            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorDesconto, 2) * 100); //115 129

            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorAcrescimo, 2) * 100); //130 144

            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento); //145 152

            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100); //153 167

            detalhe.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); //168 182

            detalhe.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)); //183 202

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 13, " ", AlinhametoValor.Direita)); //203 215

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita)); //216 230

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //231 240

            return detalhe.ToString();
        }

        /// <summary>
        /// Second record for each title. It identifies the payer, the beneficiary taken from the
        /// title's FornecedorCNPJCPF, and either the PIX data or the emitter again. Documents here
        /// are 15 wide, unlike the 14 in the headers.
        /// </summary>
        private string GerarDetalheSegmentoJ52(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            MV_EmitenteBanco banco = this._remessaPagamento.EmitenteBanco;

            _sequencial++;

            detalhe.AppendFormat("{0:000}", banco.NumeroBanco); //001 003
            detalhe.AppendFormat("{0:0000}", this._totalLotesArquivo); //004 007
            detalhe.Append("3"); //008 008
            detalhe.AppendFormat("{0:00000}", this._sequencial); //009 013

            detalhe.Append("J"); //014 014

            detalhe.Append("000"); //015 017

            detalhe.Append("52"); //018 019

            if (banco.Emi_CNPJ?.Length <= 11)
                detalhe.Append("1"); //020 020
            else
                detalhe.Append("2"); //020 020

            detalhe.Append(FuncoesHelper.FormataCampo(banco.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)); //021 035

            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //036 075

            // A null FornecedorCNPJCPF also falls to "2", because the lifted comparison is false.
            if (titulo.FornecedorCNPJCPF?.Length <= 11)
                detalhe.Append("1"); //076 076
            else
                detalhe.Append("2"); //076 076

            detalhe.Append(FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita)); //077 091

            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //092 131

            // For the Pix format, PixPagamento fills columns 132-208 and the rest is blank.
            // Otherwise, columns 132-187 repeat the emitter's inscription type, document and name.
            if (titulo.FormatoPagamento == FormatoPagamento.Pix)
            {
                detalhe.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda)); //132 208
                detalhe.Append(FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita)); //209 240
            }
            else
            {
                if (banco.Emi_CNPJ?.Length <= 11)
                    detalhe.Append("1"); //132 132
                else
                    detalhe.Append("2"); //132 132

                detalhe.Append(FuncoesHelper.FormataCampo(banco.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)); //133 147

                detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(banco.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //148 187

                detalhe.Append(FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita)); //188 240
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Extra record written only for PIX transfer titles. The key type comes from
        /// EnumHelper.RetornaIdDoEnumerado and defaults to CPFCNPJ when TipoChavePIX is null. The
        /// key itself goes in PixPagamento across 100 columns.
        /// </summary>
        private string GerarDetalheSegmentoB(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            MV_EmitenteBanco banco = this._remessaPagamento.EmitenteBanco;

            _sequencial++;

            detalhe.AppendFormat("{0:000}", banco.NumeroBanco); //-----------0001 0003

            detalhe.AppendFormat("{0:0000}", this._totalLotesArquivo); //----0004 0007

            detalhe.Append("3"); //------------------------------------------0008 0008

            detalhe.AppendFormat("{0:00000}", this._sequencial); //----------0009 0013

            detalhe.Append("B"); //------------------------------------------0014 0014

            detalhe.Append(FuncoesHelper.FormataCampo(EnumHelper.RetornaIdDoEnumerado(titulo.TipoChavePIX.GetValueOrDefault(TipoChavePIX.CPFCNPJ)).ToString(),
                                                                     2, "0", AlinhametoValor.Direita));      //0015 0016
            detalhe.Append(" "); //------------------------------------------0017 0017

            // Reads Length directly, unlike the other records, so a null Emi_CNPJ raises
            // NullReferenceException here, which Gerar rewraps.
            if (banco.Emi_CNPJ.Length > 11)
                detalhe.Append("2"); // CNPJ //---------------------------------0018 0018
            else
                detalhe.Append("1"); // CPF //----------------------------------0018 0018

            detalhe.Append(FuncoesHelper.FormataCampo(banco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //---------0019 0032

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita)); //---------0033 0062

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita)); //---------0063 0127

            detalhe.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda)); // 0128 0227

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //---------0228 0230

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //---------0231 0240

            return detalhe.ToString();
        }

        /// <summary>
        /// Detail for concessionárias/tributos titles. The barcode takes 48 columns instead of the
        /// 44 used in segment J, and the segment carries only title and payment values, with no
        /// discount or surcharge.
        /// </summary>
        private string GerarDetalheSegmentoO(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            MV_EmitenteBanco banco = this._remessaPagamento.EmitenteBanco;

            _sequencial++;

            detalhe.AppendFormat("{0:000}", banco.NumeroBanco); //-----------0001 0003

            detalhe.AppendFormat("{0:0000}", this._totalLotesArquivo); //----0004 0007

            detalhe.Append("3"); //------------------------------------------0008 0008

            detalhe.AppendFormat("{0:00000}", this._sequencial); //----------0009 0013

            detalhe.Append("O"); //------------------------------------------0014 0014

            detalhe.Append("000"); //----------------------------------------0015 0017

            detalhe.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita)); //---------0018 0065

            var nomeFornecedor = TextoHelper.RemoveAcentos(titulo.FornecedorNome);

            detalhe.Append(FuncoesHelper.FormataCampo(nomeFornecedor.ToUpper(), 30, " ", AlinhametoValor.Esquerda)); //---------0066 0095

            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento); //---------0096 0103

            detalhe.Append("REA"); //---------0104 0106

            detalhe.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); //---------0107 0121

            // Same cents conversion as segment J: round to 2 decimals, multiply by 100, 15 digits.
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100); //---------0122 0136

            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento); //---------0137 0144

            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100); //---------0145 0159

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //---------0160 0162

            detalhe.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita)); //---------0163 0171

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //---------0172 0174

            detalhe.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)); //---------0175 0194

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita)); //---------0195 0215

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita)); //---------0216 0230

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //---------0231 0240

            return detalhe.ToString();
        }

        /// <summary>
        /// Batch trailer. The record count is _sequencial + 2, adding the batch header and this
        /// trailer. The amount is the sum of ValorPagamento, rounded and written in cents. It must
        /// run after all details of the batch, and it also adds the batch's count to the file
        /// total.
        /// </summary>
        private string GerarTrailerLote(List<MV_Titulo> titulos)
        {
            StringBuilder detalhe = new StringBuilder();

            detalhe.AppendFormat("{0:000}", this._remessaPagamento.EmitenteBanco.NumeroBanco); //001 003

            detalhe.AppendFormat("{0:0000}", this._totalLotesArquivo); //004 007

            detalhe.Append("5"); //008 008

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); //009 017

            // For example, two boleto titles leave _sequencial at 4, so "000006" is written.
            detalhe.AppendFormat("{0:000000}", this._sequencial + 2); //018 023

            // The sum is taken first and rounded afterwards. For example, 100.50 + 20.25 = 120.75,
            // which becomes 12075 and is written in 18 digits.
            decimal valorTotalLote = ConversorHelper.Round(titulos.Sum(x => x.ValorPagamento), 2) * 100;

            detalhe.AppendFormat("{0:000000000000000000}", valorTotalLote); //024 041

            detalhe.Append(FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita)); //042 059

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 171, " ", AlinhametoValor.Direita)); //060 230

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //231 240

            // Each call adds to the file total, so the trailer must be generated exactly once per
            // batch for the file count to be right.
            this._totalRegistrosArquivo += this._sequencial + 2;

            return detalhe.ToString();
        }

        /// <summary>
        /// File trailer: lot "9999" and record type "9". It counts itself before writing the
        /// totals, so the record count includes the header, every batch and this line.
        /// </summary>
        private string GerarTrailer()
        {
            StringBuilder trailer = new StringBuilder();

            this._totalRegistrosArquivo++;

            trailer.AppendFormat("{0:000}", this._remessaPagamento.EmitenteBanco.NumeroBanco); //001 003

            trailer.Append("9999"); //004 007

            trailer.Append("9"); //008 008

            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); //009 017

            trailer.AppendFormat("{0:000000}", this._totalLotesArquivo); //018 023

            // Continuing the example, header 1 + batch 6 + trailer 1 gives "000008".
            trailer.AppendFormat("{0:000000}", this._totalRegistrosArquivo); //024 029

            trailer.Append(FuncoesHelper.FormataCampo(" ", 211, " ", AlinhametoValor.Esquerda)); //030 240

            return trailer.ToString();
        }

        #endregion Funções auxiliares a geração do arquivo
    }
}
