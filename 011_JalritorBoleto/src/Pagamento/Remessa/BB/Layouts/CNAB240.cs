using Evvavex.Util;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento.Remessa.BB.Layouts
{
    /// <summary>
    /// Writes one bank remittance file in the 240-column layout: file header, one batch per kind of
    /// payment, file trailer. Instances hold running counters, so one instance should generate one
    /// file at a time.
    /// </summary>
    internal class CNAB240
    {
        #region [Variáveis]

        private MV_RemessaPagamento _remessaPagamento;

        /// <summary>
        /// Running count of every record in the file, header and trailer included; it is written
        /// into the file trailer.
        /// </summary>
        private Int32 _totalRegistrosArquivo;

        /// <summary>
        /// Number of batches opened so far; it also serves as the current batch number stamped on
        /// each record of that batch.
        /// </summary>
        private Int32 _totalLotesArquivo;

        /// <summary>
        /// Record number within the current batch. It is reset at each batch header and raised by
        /// every detail segment.
        /// </summary>
        private Int32 _sequencial;

        #endregion

        #region [Construtores]

        internal CNAB240(MV_RemessaPagamento remessaPagamento)
        {
            _remessaPagamento = remessaPagamento;
        }

        #endregion

        #region [Gerar]

        internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
        {
            Jalritor.Boleto.Entidades.MV_Arquivo arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();

            try
            {
                switch (_remessaPagamento.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // With Sistema the name carries day, month and the file sequence, e.g. 25
                        // March with sequence 7 gives "PG250307.TXT". Any other TipoArquivo leaves
                        // the name and extension unset.
                        arquivo.Nome = string.Format("PG{0:ddMM}{1:00}.TXT", DateTime.Now, _remessaPagamento.SequenciaArquivo);
                        arquivo.Extensao = Extencion.TXT;
                        break;
                    case TipoArquivo.Finnet:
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
                // The original exception is kept as the inner exception, so the message and the
                // cause both reach the caller.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        #region [Privados]

        private String GerarRemessa()
        {
            StringBuilder remessa = new StringBuilder();

            // The counters are reset so that calling Gerar again on the same instance does not
            // carry over totals from an earlier file.
            _totalRegistrosArquivo = 0;

            _totalLotesArquivo = 0;

            List<MV_Titulo> linhaDigitavelBancoBrasil = new List<MV_Titulo>();

            List<MV_Titulo> linhaDigitavelOutrosBancos = new List<MV_Titulo>();


            List<MV_Titulo> pixTransferencia = new List<MV_Titulo>();


            List<MV_Titulo> pixQRCode = new List<MV_Titulo>();

            List<MV_Titulo> concessionariaTributo = new List<MV_Titulo>();



            // The order of these tests decides the batch. Pix forms are checked first, then
            // barcodes whose first three digits match the issuing bank's number, and only after
            // that utility or tax bills. A utility or tax bill whose barcode starts with the
            // bank's own number therefore lands in the "30" batch.
            foreach (MV_Titulo titulo in _remessaPagamento.Titulos)
            {
                if(titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    pixTransferencia.Add(titulo);
                }
                else if(titulo.FormaLancamento == FormaLancamento.PIXQRCode)
                {
                    pixQRCode.Add(titulo);
                }
                else if ((ConversorHelper.Int(TextoHelper.Substring(titulo.CodigoBarras, 0, 3))) == _remessaPagamento.EmitenteBanco.NumeroBanco)
                    linhaDigitavelBancoBrasil.Add(titulo);
                else if (titulo.TipoCodigoBarrasPagamento == TipoCodigoBarrasPagamento.ConcessionariasTributos)
                {
                    concessionariaTributo.Add(titulo);
                }
                else linhaDigitavelOutrosBancos.Add(titulo);
            }


            // The header must be built first because it counts itself in _totalRegistrosArquivo.
            // The trailer must come last because it prints the totals left by every batch.
            remessa.AppendLine(GerarHeader());

            // Empty groups produce no batch at all, so batch numbers stay consecutive. With only
            // Pix transfers present, that batch is batch 0001.
            if (linhaDigitavelBancoBrasil.Count > 0)
                remessa.Append(GerarLote(linhaDigitavelBancoBrasil, "30"));

            if (linhaDigitavelOutrosBancos.Count > 0)
                remessa.Append(GerarLote(linhaDigitavelOutrosBancos, "31"));

            if (pixTransferencia.Count > 0)
                remessa.Append(GerarLote(pixTransferencia, "45"));

            if (pixQRCode.Count > 0)
                remessa.Append(GerarLote(pixQRCode, "47"));

            if (concessionariaTributo.Count > 0)
                remessa.Append(GerarLoteConcessionariasTributos(concessionariaTributo,"11"));

            remessa.AppendLine(GerarTrailer());

            return remessa.ToString();
        }

        private String GerarHeader()
        {
            StringBuilder header = new StringBuilder();

            MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;
            // The header counts itself as the first record of the file.
            _totalRegistrosArquivo++;

            header.AppendFormat("{0:000}", emitente.NumeroBanco);           // 001 a 003 - Código banco debitado
            header.Append("0000");                                          // 004 a 007 - Lote de Serviço
            header.Append("0");                                             // 008 e 008 - Tipo de Registro
            header.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));    // 009 a 017 - Brancos
            // A null CNPJ/CPF makes the lifted comparison false, so it is reported as type 2. A
            // document of 11 digits or fewer is type 1.
            if (emitente.Emi_CNPJ?.Length <= 11)                            // 018 a 018 - Tipo de Inscrição Empresa                                                               
                header.Append("1");
            else header.Append("2");
            header.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); // 019 a 032 - Nº de Inscrição Empresa
            header.Append(FuncoesHelper.FormataCampo(emitente.Convenio, 9, " ", AlinhametoValor.Direita));  // 033 a 041 - Convenio
            header.Append("0126");                                          // 042 a 045 - Versão Layout
            header.Append(FuncoesHelper.FormataCampo(" ", 7, " ", AlinhametoValor.Esquerda));   // 046 a 052 - Brancos
            header.Append(FuncoesHelper.FormataCampo(emitente.Agencia, 5, "0", AlinhametoValor.Direita)); // 053 a 057 - Agência Mantenedora da Conta
            header.Append(FuncoesHelper.FormataCampo(emitente.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));  // 058 a 058 - DV Agência
            header.Append(FuncoesHelper.FormataCampo(emitente.Conta, 12, "0", AlinhametoValor.Direita));    // 059 a 070 - Nº da Conta
            header.Append(FuncoesHelper.FormataCampo(emitente.DigitoConta, 1, " ", AlinhametoValor.Esquerda));  // 071 a 071 - Dígito Verificador Conta
            header.Append(" ");                                             // 072 a 072 - DV AG/Conta Correspondente IE 51 a 120
            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper()); // 073 a 102 - Nome Empresa
            header.Append(FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(emitente.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper());  // 103 a 132 - Nome Banco
            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));   // 133 a 142 - Brancos
            header.Append("1");                                             // 143 a 143 - Código remessa (1)
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);              // 144 a 151 - Data do Arquivo
            header.AppendFormat("{0:HHmmss}", DateTime.Now);                // 152 a 157 - Hora do Arquivo
            header.AppendFormat("{0:000000}", _remessaPagamento.SequenciaArquivo);    // 158 a 163 - Número Seqüencial do Arquivo
            header.Append("000");                                           // 164 a 166 - Versão Layout do Arquivo
            header.Append("00000");                                         // 167 a 171 - Densidade de Gravação
            header.Append(FuncoesHelper.FormataCampo(" ", 54, " ", AlinhametoValor.Direita));   // 172 a 225 - Brancos
            // Each record must come to exactly 240 columns. Widths that are not fixed here depend
            // on FormataCampo padding or cutting to the stated length.
            header.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita));   // 226 a 240 - Código de Usuário

            return header.ToString();
        }

        private String GerarLote(List<MV_Titulo> titulos, String formaPagamento)
        {
            StringBuilder lote = new StringBuilder();

            // The sequence must start again at each batch so that the first detail of every batch
            // is record 00001.
            _sequencial = 0;

            lote.AppendLine(GerarHeaderLote(formaPagamento));

            lote.Append(GerarDetalhe(titulos));

            lote.AppendLine(GerarTrailerLote(titulos));

            return lote.ToString();
        }

        private String GerarLoteConcessionariasTributos(List<MV_Titulo> titulos, String formaPagamento)
        {
            StringBuilder lote = new StringBuilder();

            _sequencial = 0;

            lote.AppendLine(GerarHeaderLote(formaPagamento));

            lote.Append(GerarDetalheConcessionariasTributos(titulos));

            lote.AppendLine(GerarTrailerLote(titulos));

            return lote.ToString();
        }

        private String GerarHeaderLote(String formaPagamento)
        {
            StringBuilder header = new StringBuilder();

            var emitente = _remessaPagamento.EmitenteBanco;
            // This is incremented before it is written, so the first batch is 0001. The detail and
            // trailer records of this batch reuse this value.
            _totalLotesArquivo++;

            header.AppendFormat("{0:000}", emitente.NumeroBanco);       // 001 a 003 - Código Banco
            header.AppendFormat("{0:0000}", _totalLotesArquivo);        // 004 a 007 - Nº Seqüencial do Lote
            header.Append("1");                                         // 008 a 008 - Tipo de Registro
            header.Append("C");                                         // 009 a 009 - Tipo de Operação (R - regularização de recadastramento / escrituração, D - devolução C - crédito) 
            header.Append("98");                                        // 010 a 011 - Tipo de Serviço
            header.Append(formaPagamento);                              // 012 a 013 - Forma de Lançamento
            header.Append("000");                                       // 014 a 016 - Nr da Versão do Lote
            header.Append(" ");                                         // 017 a 017 - Brancos
            if (emitente.Emi_CNPJ?.Length <= 11)                        // 018 a 018 - Tipo de Inscrição Empresa
                header.Append("1");
            else header.Append("2");
            header.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); // 019 a 032 - Nº de Inscrição da Empresa
            header.Append(FuncoesHelper.FormataCampo(emitente.Convenio, 9, " ", AlinhametoValor.Direita));  // 033 a 041 - Código do Convênio
            header.Append("0126");                                      // 042 a 045 - Versão Layout
            header.Append(FuncoesHelper.FormataCampo(" ", 7, " ", AlinhametoValor.Esquerda));   // 046 a 052 - Brancos
            header.Append(FuncoesHelper.FormataCampo(emitente.Agencia, 5, "0", AlinhametoValor.Direita)); // 053 a 057 - Agência Mantenedora da Conta
            header.Append(FuncoesHelper.FormataCampo(emitente.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));  // 058 a 058 - DV Agência
            header.Append(FuncoesHelper.FormataCampo(emitente.Conta, 12, "0", AlinhametoValor.Direita));    // 059 a 070 - Nº da Conta
            header.Append(FuncoesHelper.FormataCampo(emitente.DigitoConta, 1, " ", AlinhametoValor.Esquerda));  // 071 a 071 - Dígito Verificador Conta
            header.Append(" ");                                         // 072 a 072 - Brancos
            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper()); // 073 a 102 - Nome Empresa
            header.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));   // 103 a 142 - Mensagem 1
            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_Endereco), 30, " ", AlinhametoValor.Esquerda).ToUpper());  // 143 a 172 - Logradouro
            header.Append(FuncoesHelper.FormataCampo(emitente.Emi_Numero, 5, "0", AlinhametoValor.Direita));    // 173 a 177 - Nº Local
            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_Complemento), 15, " ", AlinhametoValor.Esquerda).ToUpper());  // 178 a 192 - Complemento
            header.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_Cidade), 20, " ", AlinhametoValor.Esquerda).ToUpper());    // 193 a 212 - Cidade
            header.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(emitente.Emi_CEP), 8, "0", AlinhametoValor.Direita));    // 213 a 220 - CEP
            // The state code goes in without padding, so it must already be exactly two
            // characters, or every later column shifts.
            header.Append(emitente.Emi_Estado);                         // 221 a 222 - Sigla Estado
            header.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));    // 223 a 230 - Brancos
            header.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));   // 231 a 240 - Ocorrências para Retorno

            return header.ToString();
        }

        private String GerarDetalhe(List<MV_Titulo> titulos)
        {
            StringBuilder detalhe = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoJ(titulo));

                // Each title produces J and then J52 as two consecutive records. Pix transfers add
                // a third record, segment B. All three raise _sequencial.
                detalhe.AppendLine(GerarDetalheSegmentoJ52(titulo));

                if (titulo.FormaLancamento == FormaLancamento.PIXTransferencia)
                {
                    detalhe.AppendLine(GerarDetalheSegmentoB(titulo));
                }

            }

            return detalhe.ToString();
        }

        private String GerarDetalheConcessionariasTributos(List<MV_Titulo> titulos)
        {
            StringBuilder detalhe = new StringBuilder();

            foreach (MV_Titulo titulo in titulos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoO(titulo));
            }

            return detalhe.ToString();
        }

        private String GerarDetalheSegmentoJ(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            var emitente = _remessaPagamento.EmitenteBanco;
            // Incremented before it is written, so the batch's first segment is numbered 00001.
            _sequencial++;

            detalhe.AppendFormat("{0:000}", emitente.NumeroBanco);      // 001 a 003 - Código do banco da Conta do Cedente
            detalhe.AppendFormat("{0:0000}", _totalLotesArquivo);       // 004 a 007 - Lote de Serviço
            detalhe.Append("3");                                        // 008 a 008 - Tipo de Registro
            detalhe.AppendFormat("{0:00000}", _sequencial);             // 009 a 013 - Nº Sequencial do Registro no Lote
            detalhe.Append("J");                                        // 014 a 014 - Cód. Segmento do Reg. Detalhe
            detalhe.Append("0");                                        // 015 a 015 - Tipo de Movimento
            // Any non-blank instruction code is written as is. It has to be two characters to keep
            // columns 16 to 17.
            if (String.IsNullOrWhiteSpace(emitente.CodigoInstrucaoMovimentoPagamento))
                detalhe.Append("00");                                   // 016 a 017 - Cód. Instrução para Movimento
            else detalhe.Append(emitente.CodigoInstrucaoMovimentoPagamento);
            detalhe.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita));   // 018 a 061 – Código de barras
            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 30, " ", AlinhametoValor.Esquerda).ToUpper());    // 062 a 091 - Nome do Fornecedor/Cedente
            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);    // 092 a 099 - Data de Vencimento
            // Amounts go out as cents with no decimal point, 15 digits. For example, 1234.567
            // rounds to 1234.57 and becomes 000000000123457.
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo,2) * 100); // 100 a 114 - Valor Nominal do Título
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorDesconto, 2) * 100); // 115 a 129 - Valor Desconto
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorAcrescimo, 2) * 100); // 130 a 144 - Valor Acréscimo
            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);     // 145 a 152 - Data do Pagamento
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento,2) * 100); // 153 a 167 - Valor do Pagamento
            detalhe.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita));  // 168 a 182 - Outros Valores a Pagar ou Receber
            detalhe.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)); // 183 a 202 - Nosso Número
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));  // 203 a 222 - Número do Título do Cliente
            detalhe.Append("09");                                       // 223 a 224 - Moeda
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita));   // 225 a 230 - Brancos
            detalhe.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));  // 231 a 240 - Ocorrências para Retorno

            return detalhe.ToString();
        }

        private String GerarDetalheSegmentoJ52(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            var emitente = _remessaPagamento.EmitenteBanco;
            _sequencial++;

            detalhe.AppendFormat("{0:000}", emitente.NumeroBanco);      // 001 a 003 - Código do banco da Conta do Cedente
            detalhe.AppendFormat("{0:0000}", _totalLotesArquivo);       // 004 a 007 - Lote de Serviço
            detalhe.Append("3");                                        // 008 a 008 - Tipo de Registro
            detalhe.AppendFormat("{0:00000}", _sequencial);             // 009 a 013 - Nº Sequencial do Registro no Lote
            detalhe.Append("J");                                        // 014 a 014 - Cód. Segmento do Reg. Detalhe
            detalhe.Append(" ");                                        // 015 a 015 - Tipo de Movimento
            detalhe.Append("00");                                       // 016 a 017 - Cód. Instrução para Movimento
            detalhe.Append("52");                                       // 018 a 019 - Código de identificação (52)
            if (emitente.Emi_CNPJ?.Length <= 11)                        // 020 a 020 - Tipo de Inscrição Empresa
                detalhe.Append("1");
            else detalhe.Append("2");
            // In this segment the document field is 15 digits wide, one more than in the headers.
            // The type digit therefore sits at column 20.
            detalhe.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));    // 021 a 035 - Nº de Inscrição Empresa
            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitente.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper()); // 036 a 075 - Nome Empresa
            if (titulo.FornecedorCNPJCPF?.Length <= 11)                 // 076 a 076 - Tipo de Inscrição Fornecedor
                detalhe.Append("1");
            else detalhe.Append("2");
            detalhe.Append(FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita));// 077 a 091 - Nº de Inscrição do Fornecedor
            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 40, " ", AlinhametoValor.Esquerda).ToUpper());   // 092 a 131 - Nome do Fornecedor/Cedente
            // For Pix the key fills columns 132 to 208 instead of the guarantor block. Both
            // branches add up to 109 columns, ending at 240.
            if (titulo.FormatoPagamento == FormatoPagamento.Pix)
            {
                detalhe.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda));   // 132 a 208 – Chave de pagamento instantâneo
                detalhe.Append(FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita));  // 209 a 240 - Brancos
            }
            else
            {
                detalhe.Append("0"); // 132 - Tipo de Inscrição Sacador Avalista
                detalhe.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); // 133 a 147 - Nº de Inscrição Sacador Avalista
                detalhe.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));   // 148 a 187 - Nome Sacador Avalista
                detalhe.Append(FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita));  // 188 a 240 - Brancos
            }

            return detalhe.ToString();
        }

        private String GerarDetalheSegmentoB(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            var emitente = _remessaPagamento.EmitenteBanco;
            _sequencial++;

            detalhe.AppendFormat("{0:000}", emitente.NumeroBanco);      // 001 a 003 - Código do banco da Conta do Cedente
            detalhe.AppendFormat("{0:0000}", _totalLotesArquivo);       // 004 a 007 - Lote de Serviço
            detalhe.Append("3");                                        // 008 a 008 - Tipo de Registro
            detalhe.AppendFormat("{0:00000}", _sequencial);             // 009 a 013 - Nº Sequencial do Registro no Lote
            detalhe.Append("B");                                        // 014 a 014 - Cód. Segmento do Reg. Detalhe
            // A title with no key type is sent as CPF/CNPJ. The enum id is left-padded with zeros
            // to two digits.
            detalhe.Append(FuncoesHelper.FormataCampo(EnumHelper.RetornaIdDoEnumerado(titulo.TipoChavePIX.GetValueOrDefault(TipoChavePIX.CPFCNPJ)).ToString(),2,"0",AlinhametoValor.Direita)); // 015 a 016 - Tipo de chave Pix
            detalhe.Append(" "); // 017 - Brancos
            if (emitente.Emi_CNPJ?.Length <= 11) // 018 a 018 - Tipo de Inscrição Empresa
                detalhe.Append("1");
            else detalhe.Append("2");
            detalhe.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));    // 019 a 032 - Nº de Inscrição Empresa
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita)); // 033 a 062 - Mensagem 2
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita)); // 063 a 127 - Mensagem 3
            detalhe.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda)); // 128 a 227 - Chave de pagamento instantâneo
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); // 228 a 230 - Brancos
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));  // 231 a 240 - Ocorrências para Retorno


            return detalhe.ToString();
        }

        private String GerarDetalheSegmentoO(MV_Titulo titulo)
        {
            StringBuilder detalhe = new StringBuilder();

            var emitente = _remessaPagamento.EmitenteBanco;
            _sequencial++;

            detalhe.AppendFormat("{0:000}", emitente.NumeroBanco);      // 001 a 003 - Código do banco da Conta do Cedente
            detalhe.AppendFormat("{0:0000}", _totalLotesArquivo);       // 004 a 007 - Lote de Serviço
            detalhe.Append("3");                                        // 008 a 008 - Tipo de Registro
            detalhe.AppendFormat("{0:00000}", _sequencial);             // 009 a 013 - Nº Sequencial do Registro no Lote
            detalhe.Append("O");                                        // 014 a 014 - Cód. Segmento do Reg. Detalhe
            detalhe.Append("000");                                        // 015 a 017 - Tipo de Movimento e Cód. Instrução para Movimento
            // Utility and tax barcodes are padded to 48 positions, against 44 in segment J.
            detalhe.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita));   // 018 a 065 – Código de barras
            var fornecedor = TextoHelper.RemoveAcentos(titulo.FornecedorNome).ToUpper();
            detalhe.Append(FuncoesHelper.FormataCampo(fornecedor, 30, " ", AlinhametoValor.Esquerda));    // 066 a 095 - Nome do Fornecedor/Cedente
            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);    // 096 A 103 - Data de Vencimento
            // Fixed value "REA" in columns 104 to 106, written as is.
            detalhe.Append("REA");//104 A 106
            detalhe.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); //107 A 121 - cpf/cnpj
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100); // 122 a 136 - Valor Nominal do Título
            detalhe.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);     // 137 a 144 - Data do Pagamento
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100); // 145 a 159 - Valor do Pagamento
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //160 a 162
            detalhe.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita)); // 163 a 171 - Informações de Interesse do Contribuinte º
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //172  a 174
            detalhe.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)); // 175 a 194 - Nosso Número
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita)); //195 a 215
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita));  // 216 a 230 – Brancos
            detalhe.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));  // 231 a 240 - Ocorrências para Retorno

            return detalhe.ToString();
        }

        private String GerarTrailerLote(List<MV_Titulo> titulos)
        {
            StringBuilder trailer = new StringBuilder();

            trailer.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);   // 001 a 003 - Código do banco da Conta do Cedente
            trailer.AppendFormat("{0:0000}", _totalLotesArquivo);       // 004 a 007 - Lote de Serviço
            trailer.Append("5");                                        // 008 a 008 - Tipo de Registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));  // 009 a 017 - Brancos
            // The count adds 2 to the detail records for the batch header and batch trailer. For
            // example, three J/J52 titles give 6 details, so 000008.
            trailer.AppendFormat("{0:000000}", _sequencial + 2);        // 018 a 023 - Quantidade de Registros no Lote
            // The total is in cents over 18 digits and uses ValorPagamento, not ValorTitulo. For
            // example, 10.50 plus 2.25 gives 000000000000001275.
            trailer.AppendFormat("{0:000000000000000000}", ((ConversorHelper.Round(titulos.Sum(x => x.ValorPagamento),2)) * 100)); //024 a 041 - Somatória dos Pagamentos  
            trailer.Append(FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita)); // 042 a 059 - Somatória de Quantidade de Moedas
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita));  // 060 a 065 - Nº Aviso Débito
            trailer.Append(FuncoesHelper.FormataCampo(" ", 165, " ", AlinhametoValor.Direita)); // 066 a 230 - Brancos
            trailer.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));  // 231 a 240 - Ocorrências para Retorno
            // Adds the whole batch, header, details and trailer, to the file total. This must run
            // after _sequencial reaches its final value for the batch.
            _totalRegistrosArquivo += _sequencial + 2;

            return trailer.ToString();
        }

        private String GerarTrailer()
        {
            StringBuilder trailer = new StringBuilder();

            // The trailer counts itself, so the file total is 1 + the sum of every batch's records
            // + 1.
            _totalRegistrosArquivo++;

            trailer.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);   // 001 a 003 - Código do banco da Conta do Cedente
            // 9999 is the batch number used for the file trailer, not a real batch.
            trailer.Append("9999");                                     // 004 a 007 - Lote de Serviço
            trailer.Append("9");                                        // 008 a 008 - Tipo de Registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));   // 009 a 017 - Brancos
            trailer.AppendFormat("{0:000000}", _totalLotesArquivo);     // 018 a 023 - Quantidade de Lotes do Arquivo
            trailer.AppendFormat("{0:000000}", _totalRegistrosArquivo); // 024 a 029 - Quantidade de Registros no Arquivo
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); // 030 a 035 - Zeros
            trailer.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));    // 036 a 240 – Brancos

            return trailer.ToString();
        }

        #endregion

        #endregion
    }
}
