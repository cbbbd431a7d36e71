using Evvavex.Util;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento.Remessa.Sicredi.Layouts
{
    /// <summary>
    /// Writes a remittance file: one header record, then one batch per non-empty title group, then
    /// one trailer. Instance counters carry state between records, so an instance must not run two
    /// Gerar calls at the same time.
    /// </summary>
    class CNAB240
    {

        private MV_RemessaPagamento _remessaPagamento;
        private int _totalRegistrosArquivo;
        private int _totalLotesArquivo;
        /// <summary>
        /// Record number inside the current batch; reset to zero when each batch starts and
        /// incremented by every detail segment.
        /// </summary>
        private int _sequencial;

        internal CNAB240(MV_RemessaPagamento remessaPagamento)
        {
            _remessaPagamento = remessaPagamento;
        }

        /// <summary>
        /// Builds the file name for the chosen file type and then the content. When TipoArquivo
        /// matches neither case, Nome and Extensao stay unset but the content is still generated.
        /// </summary>
        internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
        {
            Jalritor.Boleto.Entidades.MV_Arquivo arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();

            try
            {
                switch (_remessaPagamento.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        arquivo.Nome = GerarNomeArquivoSicredi();
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        // Example: bank 748 gives "PGF.748.<conta>.<ddMMyy><seq>.REM". The ":000"
                        // format pads the bank number to three digits.
                        arquivo.Nome = $"PGF.{_remessaPagamento.EmitenteBanco.NumeroBancoNomenclaturaFinnet:000}.{_remessaPagamento.EmitenteBanco.ContaCedenteNomenclaturaFinnet}.{DateTime.Now:ddMMyy}{_remessaPagamento.SequencialPagamentoFinnet}.REM";
                        arquivo.Extensao = Extencion.REM;
                        break;
                }
                arquivo.Conteudo = GerarRemessa();
            }
            catch (Exception ex)
            {
                // Rewraps any failure in a plain Exception that keeps the message and holds the
                // original as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        /// <summary>
        /// With a 3-character Convenio the name is Convenio + day + month code + "01"; with 4
        /// characters the month code is left out. Any other length, including an empty Convenio,
        /// falls back to "PG" + day + "01". A null Convenio throws on the Length check.
        /// </summary>
        private string GerarNomeArquivoSicredi()
        {
            // Indexed by DateTime.Month (1-12), so index 0 is never read. October to December use
            // the letters O, N and D so the month takes one character: day 05 in November gives
            // "05N".
            List<string> meses = new List<string>() { "", "1", "2", "3", "4", "5", "6", "7", "8", "9", "O", "N", "D" };

            string nomeArquivo = _remessaPagamento.EmitenteBanco.Convenio;
            string dia = $"{DateTime.Now:dd}";
            string mes = meses.ElementAt(DateTime.Now.Month) ?? "";
            // The sequence in the name is always "01", so two files made for the same convenio on
            // the same day get the same name.
            string numeroSequencial = "01";

            if (_remessaPagamento.EmitenteBanco.Convenio.Length == 3)
                return nomeArquivo + dia + mes + numeroSequencial + $".REM";
            else if (_remessaPagamento.EmitenteBanco.Convenio.Length == 4)
                return nomeArquivo + dia + numeroSequencial + $".REM";
            return $"PG{dia}{numeroSequencial}.REM";
        }

        private string GerarRemessa()
        {
            StringBuilder remessa = new StringBuilder();

            // Counters are reset here so that a second GerarRemessa call on the same instance does
            // not carry over totals. _sequencial is reset per batch instead.
            _totalRegistrosArquivo = 0;
            _totalLotesArquivo = 0;

            List<MV_Titulo> titulosSicredi = new List<MV_Titulo>();
            List<MV_Titulo> titulosOutroBanco = new List<MV_Titulo>();
            List<MV_Titulo> titulosOutroBancoPixTransferencia = new List<MV_Titulo>();
            List<MV_Titulo> titulosOutroBancoPixQRCode = new List<MV_Titulo>();
            List<MV_Titulo> titulosConcessionariasTributos = new List<MV_Titulo>();

            // Order of the checks matters: PIX form overrides the barcode test, and a barcode
            // whose first three digits equal the emitter bank goes to the same-bank group before
            // the utility/tax check. Each title lands in exactly one group.
            foreach (MV_Titulo titulo in _remessaPagamento.Titulos)
            {
                if (titulo.FormaLancamento.GetValueOrDefault() == FormaLancamento.PIXTransferencia)
                {
                    titulosOutroBancoPixTransferencia.Add(titulo);
                }
                else if (titulo.FormaLancamento.GetValueOrDefault() == FormaLancamento.PIXQRCode)
                {
                    titulosOutroBancoPixQRCode.Add(titulo);
                }
                else if (ConversorHelper.Int(TextoHelper.Substring(titulo.CodigoBarras, 0, 3)) == _remessaPagamento.EmitenteBanco.NumeroBanco) //Banco Sicredi
                    titulosSicredi.Add(titulo);
                else if (titulo.TipoCodigoBarrasPagamento.GetValueOrDefault() == TipoCodigoBarrasPagamento.ConcessionariasTributos)
                {
                    titulosConcessionariasTributos.Add(titulo);
                }
                else
                    titulosOutroBanco.Add(titulo);
            }

            // Order of generation is required: the header adds its own record to the file count,
            // and each batch header raises _totalLotesArquivo, which the following details and the
            // trailer use as the batch number.
            remessa.AppendLine(GerarHeader());

            // Empty groups produce no batch, so batch numbers stay consecutive: 1..N over the
            // non-empty groups in this fixed order.
            if (titulosSicredi.Count > 0)
                remessa.Append(GerarLote(titulosSicredi, "30"));
            if (titulosOutroBanco.Count > 0)
                remessa.Append(GerarLote(titulosOutroBanco, "31"));
            if (titulosOutroBancoPixTransferencia.Count > 0)
                remessa.Append(GerarLote(titulosOutroBancoPixTransferencia, "45"));
            if (titulosOutroBancoPixQRCode.Count > 0)
                remessa.Append(GerarLote(titulosOutroBancoPixQRCode, "47"));
            // Utility/tax titles use form code "11" (bills and taxes with barcode), and they get a
            // separate batch made of segment O records.
            if (titulosConcessionariasTributos.Count > 0)
                remessa.Append(GerarLoteConcessionariasTributos(titulosConcessionariasTributos, "11"));

            remessa.AppendLine(GerarTrailer());

            return remessa.ToString();
        }

        private string GerarHeader()
        {
            StringBuilder header = new StringBuilder();

            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            // Counts this header line toward the file record total written in the trailer.
            _totalRegistrosArquivo++;

            // Código do banco na compensação 001-003 9(3)
            header.Append($"{emitente.NumeroBanco:000}");

            // Lote de serviço 004-007 9(4)
            header.Append("0000");

            // Tipo de registro 008-008 9(1)
            header.Append("0");

            // Uso exclusivo FEBRABAN/CNAB 009-017 X(9)
            header.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));

            // Tipo de inscrição da empresa 018-018 9(1)
            // 1 - CPF | 2 - CNPJ
            // Numero do CPF/CNPJ, completar com zeros a esquerda
            if (emitente.Emi_CNPJ?.Length <= 11)
                header.Append("1");
            else
                header.Append("2");
            // A CNPJ with 11 or fewer characters is marked CPF. A null Emi_CNPJ makes the
            // comparison false, so the type is "2", and the padding then depends on FormataCampo.
            header.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));

            // Código do Convênio no Banco 033-052 X(20)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Convenio, 20, " ", AlinhametoValor.Esquerda)}");

            // Agencia mantenedora da conta 053-057 9(5)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Agencia, 5, "0", AlinhametoValor.Direita)}");

            // Dígito verificador da Ag. 058-058 X(1)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)}");

            // Número da Conta Corrente 059-070 9(12)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Conta, 12, "0", AlinhametoValor.Direita)}");

            // Dígito verificador da conta 071-071 X(1)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.DigitoConta, 1, " ", AlinhametoValor.Esquerda)}");

            // Dígito verificador da Ag/Conta 072-072 X(1)
            header.Append(" ");

            // Nome da Empresa 073-102 X(30)
            header.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Nome do Banco 103-132 X(30)
            header.Append($"{FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(emitente.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Uso exclusivo FEBRABAN/CNAB 133-142 X(10)
            header.Append($"{FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)}");

            // Código Remessa / Retorno 143-143 9(1)
            header.Append("1");

            // Data de geração do arquivo 144-151 9(8)
            header.Append($"{DateTime.Now:ddMMyyyy}");

            // Hora de geração do arquivo 152-157 9(6)
            header.Append($"{DateTime.Now:HHmmss}");

            // Número Seqüencial do arquivo 158-163 9(6)
            header.Append($"{_remessaPagamento.SequenciaArquivo:000000}");

            // Nr. da Versão do Layout do Arq. 164-166 9(3)
            header.Append($"082");

            // Densidade de gravação 167-171 9(5)
            header.Append($"01600");

            // Uso exclusivo FEBRABAN/CNAB 172-240 X(69)
            header.Append($"{FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita)}");

            return header.ToString();
        }

        /// <summary>
        /// formaPagamento is the two-character code written to positions 012-013 of the batch
        /// header.
        /// </summary>
        private string GerarLote(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder lote = new StringBuilder();
            // Numbering restarts within each batch; the batch trailer counts _sequencial + 2 for
            // the batch header and trailer.
            _sequencial = 0;

            lote.AppendLine(GerarHeaderLote(formaPagamento));
            lote.Append(GerarDetalhe(titulos));
            lote.AppendLine(GerarTrailerLote(titulos));

            return lote.ToString();
        }

        private string GerarLoteConcessionariasTributos(List<MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder lote = new StringBuilder();
            _sequencial = 0;

            lote.AppendLine(GerarHeaderLote(formaPagamento));
            lote.Append(GerarDetalheConcessionariasTributos(titulos));
            lote.AppendLine(GerarTrailerLote(titulos));

            return lote.ToString();
        }

        private string GerarHeaderLote(string formaPagamento)
        {
            StringBuilder header = new StringBuilder();

            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            // Incremented before use, so the first batch is numbered 0001. Detail and trailer
            // records read this value as their own batch number.
            _totalLotesArquivo++;

            // Código do banco na compensação 001-003
            header.Append($"{emitente.NumeroBanco:000}");

            // Lote de serviço 004-007
            header.Append($"{_totalLotesArquivo:0000}");

            // Tipo de Registro 008-008
            header.Append($"1");

            // Tipo de Operação 009-009
            header.Append($"C");

            // Tipo de serviço 010-011
            header.Append($"03");

            // Forma de Lançamento 012-013
            header.Append($"{formaPagamento}");

            // Nr. da Versão do Layout do Lote 014-016
            header.Append($"042");

            // Uso Exclusivo FEBRABAN/CNAB 017-017
            header.Append($" ");

            // Tipo de Inscricao da Empresa 018-018
            // 1 - CPF | 2 - CNPJ
            // Numero de Inscrição da Empresa 019-032
            // Completar a esquerda com zeros
            if (emitente.Emi_CNPJ?.Length <= 11)
                header.Append("1");
            else
                header.Append("2");
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)}");

            // Código do Convênio no Banco 033-052
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Convenio, 20, " ", AlinhametoValor.Esquerda)}");

            // Agencia mantenedora da conta 053-057 9(5)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Agencia, 5, "0", AlinhametoValor.Direita)}");

            // Dígito verificador da Ag. 058-058 X(1)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)}");

            // Número da Conta Corrente 059-070 9(12)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Conta, 12, "0", AlinhametoValor.Direita)}");

            // Dígito verificador da conta 071-071 X(1)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.DigitoConta, 1, " ", AlinhametoValor.Esquerda)}");

            // Dígito verificador da Ag/Conta 072-072 X(1)
            header.Append(" ");

            // Nome da Empresa 073-102 X(30)
            header.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Mensagem Instrução 9 103-142 X(40)
            // VAGO
            header.Append($"{FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita)}");

            // Logradouro 143-172 X(30)
            header.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_Endereco), 30, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Número 173-177 X(5)
            header.Append($"{FuncoesHelper.FormataCampo(emitente.Emi_Numero, 5, "0", AlinhametoValor.Direita)}");

            // Complemento 178-192 X(15)
            header.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_Complemento), 15, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Cidade 193-212 X(20)
            header.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_Cidade), 20, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // CEP 213-220 X(8)
            header.Append($"{FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(emitente.Emi_CEP), 8, "0", AlinhametoValor.Direita)}");

            // Estado 221-222 X(2)
            header.Append($"{emitente.Emi_Estado}");

            // Uso Exclusivo FEBRABAN/CNAB 223-230 X(8)
            // VAGO
            header.Append($"{FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita)}");

            // Uso Exclusivo FEBRABAN/CNAB 231-240 X(10)
            // VAGO
            header.Append($"{FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)}");

            return header.ToString();
        }

        private string GerarDetalhe(List<MV_Titulo> titulos)
        {
            StringBuilder lote = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                // Every title in these batches gets a J segment followed by a J-52. A PIX transfer
                // adds a B segment, so it takes three sequence numbers and the others two.
                lote.AppendLine(GerarDetalheSegmentoJ(titulo));
                lote.AppendLine(GerarDetalheSegmentoJ52(titulo));
                if (titulo.FormaLancamento.GetValueOrDefault() == FormaLancamento.PIXTransferencia)
                {
                    lote.AppendLine(GerarDetalheSegmentoB(titulo));
                }
            }

            return lote.ToString();
        }

        private string GerarDetalheConcessionariasTributos(List<MV_Titulo> titulos)
        {
            StringBuilder lote = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                lote.AppendLine(GerarDetalheSegmentoO(titulo));
            }

            return lote.ToString();
        }

        private string GerarDetalheSegmentoJ(MV_Titulo titulo)
        {
            StringBuilder segmento = new StringBuilder();
            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            // Every segment increments the shared sequence, so a title's J and J-52 get
            // consecutive numbers: for example 1 and 2, then 3 and 4.
            _sequencial++;

            //Código do banco 001-003
            segmento.Append($"{emitente.NumeroBanco:000}");

            //Número de lote 004-007
            segmento.Append($"{_totalLotesArquivo:0000}");

            //Registro detalhe 008-008
            segmento.Append($"3");

            //Num sequencial reg lote 009-013
            segmento.Append($"{_sequencial:00000}");

            // Segmento a 014-014
            segmento.Append($"J");

            // tipo de Mov. 015 - 015
            segmento.Append($"0");

            // Codigo de Movimento 016-017
            // 00 - Inclusão de Registro Detalhe Liberado
            // 09 - Manutenção do Registro (menos na data de pagamento, data nominal ou percentual de desconto/multa ou mora)
            if (string.IsNullOrWhiteSpace(emitente.CodigoInstrucaoMovimentoPagamento))
                segmento.Append("00");
            else
                segmento.Append($"{emitente.CodigoInstrucaoMovimentoPagamento}");

            // Código de barras 018-061
            segmento.Append($"{FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita)}");

            // Nome Fornecedor 062-091 X(30)
            segmento.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 30, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Dt Vencimento 092-099
            segmento.Append($"{titulo.DataVencimento:ddMMyyyy}");

            // Valor titulo 100-114 9(13)V99
            segmento.Append($"{(ConversorHelper.Round(titulo.ValorTitulo, 2) * 100):000000000000000}");

            // Valor desconto 115-129 9(13)V99
            segmento.Append($"{(ConversorHelper.Round(titulo.ValorDesconto, 2) * 100):000000000000000}");

            // Valor Acrescimo 130-144 9(13)V99
            segmento.Append($"{(ConversorHelper.Round(titulo.ValorAcrescimo, 2) * 100):000000000000000}");

            // Data Pagamento 145-152 9(8)
            segmento.Append($"{titulo.DataPagamento:ddMMyyyy}");

            // Valor Pagamento 153-167 9(13)V99
            segmento.Append($"{(ConversorHelper.Round(titulo.ValorPagamento, 2) * 100):000000000000000}");

            // Qt Moeda 168-182 9(9)9(6)
            segmento.Append($"{FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)}");

            // Nr Docto Atrib Empresa 183-202 X(20)
            segmento.Append($"{FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)}");

            // Uso Exclusivo FEBRABAN/CNAB 203-222
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita)}");

            // Tipo de moeda 223-224
            segmento.Append($"09");

            // Uso Exclusivo FEBRABAN/CNAB 225-230
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita)}");

            // Ocorrências do Retorno 231-240
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)}");

            return segmento.ToString();
        }

        private string GerarDetalheSegmentoJ52(MV_Titulo titulo)
        {
            StringBuilder segmento = new StringBuilder();
            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            //Código do banco 001-003
            segmento.Append($"{emitente.NumeroBanco:000}");

            //Número de lote 004-007
            segmento.Append($"{_totalLotesArquivo:0000}");

            //Registro detalhe 008-008
            segmento.Append($"3");

            //Num sequencial reg lote 009-013
            segmento.Append($"{_sequencial:00000}");

            // Segmento a 014-014
            segmento.Append($"J");

            // tipo de Mov. 015 - 015
            segmento.Append(" ");

            // Codigo de Movimento 016-017
            segmento.Append($"01");

            // Tipo Identificacao 018-019
            segmento.Append($"52");

            // Tipo de Inscrição da Empresa 020-020
            // 1 - CPF | 2 - CNPJ
            // Numero CPF/CNPJ Pagador 021-035
            // Completar com zeros a esquerda
            if (emitente.Emi_CNPJ?.Length <= 11)
                segmento.Append("1");
            else
                segmento.Append("2");
            // The pagador document here is padded to 15 digits, while the header uses 14.
            segmento.Append($"{FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)}");

            // Nome do Pagador 036-075 X(40)
            segmento.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // Tipo de Inscrição do Beneficiário 076-076
            // 1 - CPF | 2 - CNPJ
            // Numero CPF/CNPJ Beneficiario 077-091
            // Completar com zeros a esquerda
            if (titulo.FornecedorCNPJCPF?.Length <= 11)
                segmento.Append("1");
            else
                segmento.Append("2");
            segmento.Append($"{FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita)}");

            // Nome do Beneficiario 092-131 X(40)
            segmento.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 40, " ", AlinhametoValor.Esquerda).ToUpper()}");

            // For PIX the key or QR payload fills positions 132-208 in place of the complementary
            // pagador block. Both branches add up to 240 columns.
            if (titulo.FormatoPagamento.GetValueOrDefault() == FormatoPagamento.Pix)
            {
                // PIX 132 a 208 X(77) Novo
                segmento.Append($"{FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda)}");
                // BRANCO 209 - 240 X(32)
                segmento.Append($"{FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita)}");
            }
            else
            {
                // Tipo de Inscrição do Pagador complementar 132-132
                // Numero CPF/CNPJ Pagador complementar 133-147
                // Completar com zeros a esquerda
                if (emitente.Emi_CNPJ?.Length <= 11)
                    segmento.Append("1");
                else
                    segmento.Append("2");
                segmento.Append($"{FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)}");

                // Name of the complementary pagador, positions 148-187 X(40).
                segmento.Append($"{FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper()}");

                // BRANCO 188 - 240 X(53)
                segmento.Append($"{FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita)}");
            }

            return segmento.ToString();
        }

        private string GerarDetalheSegmentoB(MV_Titulo titulo)
        {
            StringBuilder segmento = new StringBuilder();
            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            // Código do banco sacador/avalista 001-003
            segmento.Append($"{emitente.NumeroBanco:000}");

            // Lote de serviço 004-007
            segmento.Append($"{_totalLotesArquivo:0000}");

            // Tipo de registro 008-008
            segmento.Append($"3");

            // Número Sequencial Registro Lote 009-013
            segmento.Append($"{_sequencial:00000}");

            // Cód. segmentos do Reg. Detalhe 014-014
            segmento.Append($"B");

            // Tipo de Chave PIX 015 - 016
            segmento.Append(FuncoesHelper.FormataCampo(EnumHelper.RetornaIdDoEnumerado<TipoChavePIX>(titulo.TipoChavePIX.GetValueOrDefault(TipoChavePIX.CPFCNPJ)).ToString(), 2, "0", AlinhametoValor.Direita));
            // Blank filler for position 017.
            segmento.Append(" ");

            // Tipo inscrição sacador/avalista 018-018
            // 1 - CPF | 2 - CNPJ
            // Numero inscrição sacador/avalista 019-032
            // Completar com zeros a esquerda
            if (emitente.Emi_CNPJ.Length <= 11)
                segmento.Append("1");
            else
                segmento.Append("2");
            segmento.Append($"{FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)}");

            // Codigo da camara centralizadora 033 - 062
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita)}");

            // CNPJ / CPF / Chave Alatória 063 - 127
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita)}");

            // Chave Pix 128 - 227
            segmento.Append($"{FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda)}");

            // BRANCO 228 - 230
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)}");

            // Ocorrencias para retorno 231-240
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)}");

            return segmento.ToString();
        }

        private string GerarDetalheSegmentoO(MV_Titulo titulo)
        {
            StringBuilder segmento = new StringBuilder();
            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            //Código do banco 001-003
            segmento.Append($"{emitente.NumeroBanco:000}");

            //Número de lote 004-007
            segmento.Append($"{_totalLotesArquivo:0000}");

            //Registro detalhe 008-008
            segmento.Append($"3");

            //Num sequencial reg lote 009-013
            segmento.Append($"{_sequencial:00000}");

            // Segmento a 014-014
            segmento.Append($"O");

            // Codigo de Movimento 015-017
            segmento.Append($"000");

            // Código de barras 018-065
            segmento.Append($"{FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita)}");

            // Nome Concessionária 066-095 X(30)
            var conc = TextoHelper.RemoveAcentos(titulo.FornecedorNome);
            segmento.Append($"{FuncoesHelper.FormataCampo(conc.ToUpper(), 30, " ", AlinhametoValor.Esquerda)}");

            //Data vencimento 096-103
            segmento.Append($"{titulo.DataVencimento:ddMMyyyy}");

            // Identificação da segmentação 104-106
            segmento.Append($"REA");

            // Quantidade de moeda 107-121
            segmento.Append($"{FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)}");

            // Valor titulo 122-136 9(13)V99
            segmento.Append($"{(ConversorHelper.Round(titulo.ValorTitulo, 2) * 100):000000000000000}");

            // Data Pagamento 137-144 9(8)
            segmento.Append($"{titulo.DataPagamento:ddMMyyyy}");

            // Valor Pagamento 145-159 9(13)V99
            segmento.Append($"{(ConversorHelper.Round(titulo.ValorPagamento, 2) * 100):000000000000000}");

            // Categoria Lançamento 160-162
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)}");

            // Hora Consulta 163-171
            segmento.Append($"{FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita)}");

            // Identificador de Fluxo 172-174
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)}");

            // Nr Docto Atrib Empresa 175-194 X(20)
            segmento.Append($"{FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)}");

            // Uso Exclusivo FEBRABAN/CNAB 195-215
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita)}");

            // Uso Exclusivo FEBRABAN/CNAB 216-230
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita)}");

            // Ocorrências do Retorno 231-240
            segmento.Append($"{FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)}");

            return segmento.ToString();
        }

        private string GerarTrailerLote(List<MV_Titulo> titulos)
        {
            StringBuilder trailerLote = new StringBuilder();

            // Código do banco 001-003
            trailerLote.Append($"{_remessaPagamento.EmitenteBanco.NumeroBanco:000}");

            // Lote de serviço 004-007
            trailerLote.Append($"{_totalLotesArquivo:0000}");

            // Tipo de registro 008-008
            trailerLote.Append($"5");

            // Uso Exclusivo FEBRABAN/CNAB 009-017
            trailerLote.Append($"{FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)}");

            // Quantidade de registros do lote 018-023
            trailerLote.Append($"{(_sequencial+2):000000}");

            // Somatório dos Valores 024-041
            trailerLote.Append($"{(ConversorHelper.Round(titulos.Sum(x => x.ValorPagamento), 2) * 100):000000000000000000}");

            // Somatório de Quantidade de Moeda 042-059
            trailerLote.Append($"{FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita)}");

            // Número aviso débito 060-065
            trailerLote.Append($"{FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita)}");

            // Uso Exclusivo FEBRABAN/CNAB 066-230 X(165)
            trailerLote.Append($"{FuncoesHelper.FormataCampo(" ", 165, " ", AlinhametoValor.Direita)}");

            // Ocorrências do Retorno 231-240 X(10)
            trailerLote.Append($"{FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)}");

            // Adds this batch's records to the file total. It must run after all details so that
            // _sequencial is final.
            _totalRegistrosArquivo += (_sequencial + 2);

            return trailerLote.ToString();
        }

        private string GerarTrailer()
        {
            StringBuilder trailer = new StringBuilder();

            // Counts the trailer itself before the total is written below.
            _totalRegistrosArquivo++;

            // Código do banco na Compensação 001-003
            trailer.Append($"{_remessaPagamento.EmitenteBanco.NumeroBanco:000}");

            // Lote de Serviço 004-007
            trailer.Append("9999");

            // Tipo de Registro 008-008
            trailer.Append("9");

            // Uso Exclusivo FEBRABAN/CNAB 009-017
            trailer.Append($"{FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)}");

            // Quantidade de Lotes do Arquivo 018-023
            trailer.Append($"{_totalLotesArquivo:000000}");

            // Quantidade de registros do arquivo 024-029
            trailer.Append($"{(_totalRegistrosArquivo):000000}");

            // Uso Exclusivo FEBRABAN/CNAB 030-240 X(211)
            trailer.Append($"{FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)}");
            // The 6 zeros above plus these 205 blanks fill positions 030-240.
            trailer.Append($"{FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda)}");

            return trailer.ToString();
        }
    }
}
