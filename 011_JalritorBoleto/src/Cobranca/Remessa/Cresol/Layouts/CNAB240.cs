using Evvavex.Util;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Cresol.Layouts
{
    /// <summary>
    /// Builds one CNAB 240 remittance file: file header, one batch header, detail segments per
    /// slip, batch trailer and file trailer, each record 240 columns.
    /// </summary>
    internal class CNAB240
    {
        private Entidades.MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(Entidades.MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Naming and header fields are taken from the first slip only, so every slip in the
        /// request is assumed to share the same bank, agreement and account. An empty slip list
        /// leaves the first slip null and the first dereference throws.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            var arquivo = new MV_Arquivo();
            try
            {
                Entidades.MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Any other file type leaves Nome and Extensao unset.
                        arquivo.Nome = string.Format("{0}{1}{2:dd}.REM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), FuncoesHelper.MesArquivo(), DateTime.Now); //"CCCCC"+MMM+DD
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet); //"CB.bb.CCCCCCCCCCCCCCCCCCCCCC.DDMMAA.nnn"
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Rewraps every failure as a plain Exception with the same message, keeping the
                // original as inner exception.
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(Entidades.MV_Boleto boleto)
        {
            var remessa = new StringBuilder();
            // Counts detail records in the batch; each segment builder increments it before
            // writing, so the first segment is numbered 1.
            int sequencial = 0;

            remessa.AppendLine(GerarHeader(boleto));
            remessa.AppendLine(GerarHeaderLote(boleto));
            // Append rather than AppendLine because every detail line already ends with its own
            // line break.
            remessa.Append(GerarDetalhe(ref sequencial));
            // Trailers must come after the details so that sequencial holds the final detail
            // count.
            remessa.AppendLine(GerarTrailerLote(boleto, sequencial));
            remessa.AppendLine(GerarTrailer(boleto, sequencial));

            return remessa.ToString();
        }

        private string GerarHeader(Entidades.MV_Boleto boleto)
        {
            StringBuilder remessa = new StringBuilder();
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //Posição 1 a 3 - Código do Banco
            remessa.Append("0000"); //Posição 4 a 7 - Lote de Serviço
            remessa.Append("0"); //Posição 8 a 8 - Tipo de Registro
            remessa.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); //Posição 09 a 17 – Uso exclusivo da FEBRABAN/CNAB
            // Eleven digits or fewer means an individual taxpayer number (type 1); otherwise a
            // company number (type 2). A null number gives false and falls to type 2.
            remessa.Append((boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2")); //Posição 18 a 18 – Tipo de Inscrição da Empresa
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //Posição 19 a 32 – Número de Inscrição da Empresa com Relação ao Banco 
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, "0", AlinhametoValor.Direita)); //Posição 33 a 52 – Número do Convenio de Cobrança
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //Posição 53 a 57 – Agência Mantenedora da Conta
            remessa.Append(FuncoesHelper.FormataCampo("0", 1, "0", AlinhametoValor.Direita)); //Posição 58 a 58 – Texto “Ø” (Zero)
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita)); //Posição 59 a 70 – Número da Conta Corrente para Débito
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Posição 71 a 71 – Dígito Verificador da Conta
            remessa.Append(FuncoesHelper.FormataCampo(" ", 1, " ", AlinhametoValor.Esquerda)); //Posição 72 a 72 – Dígito Verificador Ag./Conta
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //Posição 73 a 102 – Nome da Empresa/PESSOA
            remessa.Append(FuncoesHelper.FormataCampo("Cresol", 30, " ", AlinhametoValor.Esquerda)); //Posição 103 a 132 – Nome do Banco;
            remessa.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Posição 133 a 142 – Uso Exclusivo FEBRABAN/CNAB
            remessa.Append("1"); //Posição 143 a 143 – Código Remessa/Retorno
            remessa.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //Posição 144 a 151 – Data da Geração
            remessa.AppendFormat("{0:HHmmss}", DateTime.Now); //Posição 152 a 157 – Hora da Geração
            remessa.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo); //Posição 158 a 163 – Sequencial Arquivo
            remessa.Append("084"); //Posição 164 a 166 – Nº. Vers do Layout do Arquivo
            remessa.Append("00000"); //Posição 167 a 171 – Densidade de Gravação
            remessa.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita)); //Posição 172 a 240 – Uso Exclusivo FEBRABAN/CNAB
            return remessa.ToString();
        }

        private string GerarHeaderLote(Entidades.MV_Boleto boleto)
        {
            StringBuilder remessa = new StringBuilder();
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //Posição 1 a 3 – Código do Banco
            remessa.Append("0001"); //Posição 4 a 7 – Lote de Serviço
            remessa.Append("1"); //Posição 8 a 8 – Tipo de Registro
            remessa.Append("R"); //Posição 9 a 9 -Tipo de Operação
            remessa.Append("01"); //Posição 10 a 11 – Tipo de Serviço
            remessa.Append("  "); //Posição 12 a 13 – Uso Exclusivo FEBRABAN/CNAB 
            remessa.Append("042"); //Posição 14 a 16 – Nº do Versão do Layout do Lote 
            remessa.Append(" "); //Posição 17 a 17 – Uso Exclusivo FEBRABAN/CNAB 
            remessa.Append((boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2")); //Posição 18 a 18 – Tipo de Insc. da Empresa
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)); //Posição 19 a 33 – Número de Insc. da Empresa
            // Builds the agreement code as a fixed prefix, agency (5), account (7) and account
            // digit (1), a 20-character value, padded to 20 columns.
            remessa.Append(FuncoesHelper.FormataCampo("0000009" + FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita) + FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita) + FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita), 20, " ", AlinhametoValor.Direita)); //Posição 34 a 53 – Código do Convênio no Banco
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //Posição 54 a 58 – Agência Mantenedora da Conta
            remessa.Append(FuncoesHelper.FormataCampo(" ", 1, " ", AlinhametoValor.Esquerda)); //Posição 59 a 59 – Dígito Verificador da Ag.
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita)); //Posição 60 a 71 – Conta Corrente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Posição 72 a 72 – Digito Verificador da Conta
            remessa.Append(FuncoesHelper.FormataCampo(" ", 1, " ", AlinhametoValor.Esquerda)); //Posição 73 a 73 – Dígito Verificador Ag. / Conta
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //Posição 74 a 103 – Nome da Empresa
            remessa.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita)); //Posição 104 a 183 – Mensagem 1
            remessa.Append("000000000000000000000000"); //Posição 184 a 207 – Nº remessa/ retorno
            remessa.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita)); //Posição 208 a 240 – Uso exclusivo FEBRABAN/CNAB
            return remessa.ToString();
        }

        /// <summary>
        /// Writes P and Q for every slip, plus R only when a fine is set, so a slip takes two or
        /// three records and sequencial advances by the same amount.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();

            foreach (Entidades.MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                remessa.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                remessa.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));
                // Segment R only carries the fine; with no fine it is left out entirely.
                if (boleto.Multa > 0)
                    remessa.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return remessa.ToString();
        }

        private string GerarDetalheSegmentoP(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            sequencial++;

            remessa.AppendFormat("{0:000}", boleto.NumeroBanco);
            remessa.Append("0001");
            remessa.Append("3"); //REGISTRO DETALHE
            // Record number within the batch, five digits; the batch tolerates at most 99999
            // detail records.
            remessa.AppendFormat("{0:00000}", sequencial);
            remessa.Append("P");
            remessa.Append(" ");
            remessa.Append("01"); //CÓDIO DE MOVIMENTO, REMESSA
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //AGÊNCIA
            remessa.Append(" ");
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita)); //CONTA
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //DÍGITO VERIFICADOR DA CONTA
            remessa.Append(" ");
            remessa.Append("00000000");
            remessa.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
            remessa.Append("0"); //TIPO DE COBRANÇA
            remessa.Append("0"); //FORMA DE CADASTRAMENTO
            remessa.Append("0"); //TIPO DE DOCUMENTO
            switch (boleto.Emitente)
            {
                case UtilBoleto.Emitente.Cedente:
                    remessa.Append("2"); //IDENTIFICAÇÃO DA EMISSÃO DO BLOQUETO
                    remessa.Append("2"); //DISTRIBUIÇÃO DO BLOQUETO
                    break;
                case UtilBoleto.Emitente.Banco:
                    remessa.Append("1"); //IDENTIFICAÇÃO DA EMISSÃO DO BLOQUETO
                    remessa.Append("1"); //DISTRIBUIÇÃO DO BLOQUETO
                    break;
            }
            remessa.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda)); //NÚMERO DO DOCUMENTO DE COBRANÇA
            remessa.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //DATA DE VENCIMENTO DO TÍTULO
            // Amounts are written in cents with no separator; 150.75 becomes 000000000015075.
            remessa.AppendFormat("{0:000000000000000}", (boleto.Valor * 100)); //VALOR NOMINAL DO TÍTULO
            remessa.Append("00000"); //AGÊNCIA ENCARREGADA DA COBRANÇA
            remessa.Append(" "); //DÍGITO VERIFICADO AG. ENCARREGADA
            remessa.Append("02"); //ESPÉCIE DO TÍTULO
            // Defaults acceptance to "N" and writes it back to the slip, so the caller's object is
            // changed.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            remessa.Append(boleto.Aceite); //IDENTIFICAÇÃO
            remessa.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento); //DATA DA EMISSÃO DO DOCUMENTO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, " ", AlinhametoValor.Esquerda)); //CÓDIGO DE JURO DE MORA
            if (boleto.JurosMora > 0)
            {
                remessa.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); //DATA DO JURO DE MORA
                // JurosMora is read as a percentage of the face value and converted to the
                // money amount. Example: 1000.00 at 0.033 gives 0.33 per day, written as 33 cents.
                // The slip keeps its percentage, so generating it again gives the same amount.
                var jurosMora = (boleto.Valor * boleto.JurosMora) / 100;
                // Rounded to two places so the cents field holds a whole number.
                jurosMora = ConversorHelper.Round(jurosMora, 2);
                remessa.AppendFormat("{0:000000000000000}", (jurosMora * 100)); //JUROS DE MORA POR DIA/TAXA
            }
            else
            {
                remessa.Append("00000000"); //DATA DO JURO DE MORA
                remessa.Append("000000000000000"); //JUROS DE MORA POR DIA/TAXA
            }
            remessa.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita)); //CÓDIGO DO DESCONTO 1
            // Discount date is always the due date. Every positive code writes
            // DescontoPontualidadeValor in the 15-column value/percentage field.
            if (boleto.CodigoDesconto > 0)
            {
                remessa.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //DATA DE DESCONTO 1
                remessa.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadeValor * 100)); //VALOR/PERCENTUAL A SER CONCEDIDO

            }
            else
            {
                remessa.Append("00000000"); //DATA DE DESCONTO 1
                remessa.Append("000000000000000"); //VALOR/PERCENTUAL A SER CONCEDIDO
            }
            remessa.Append("000000000000000"); //VALOR DO IOF A SER RECOLHIDO
            remessa.AppendFormat("{0:000000000000000}", (boleto.ValorAbatimento * 100)); //VALOR DO ABATIMENTO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda)); //IDENTIFICAÇÃO DO TÍTULO NA EMPRESA
            // Protest code 0 is replaced by 3 on the slip itself before use.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;
            if (boleto.Protesto)
            {
                remessa.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita)); //CÓDIGO PARA PROTESTO
                remessa.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //NÚMERO DE DIAS PARA PROTESTO
            }
            else
            {
                // Without protest the code is still written as 3 with zero days.
                remessa.Append("3"); //CÓDIGO PARA PROTESTO
                remessa.Append("00"); //NÚMERO DE DIAS PARA PROTESTO

            }
            remessa.Append("2"); //CLASSIFICAÇÃO DO TÍTULO
            remessa.Append("   "); //Nº SEQÜENCIAL DO REGISTRO
            remessa.Append("09"); //CÓDIGO DA MOEDA
            remessa.Append("00000000000"); //NÚMERO DO CONTRATO
            return remessa.ToString();
        }

        private string GerarDetalheSegmentoQ(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            sequencial++;

            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //CODIGO DO BANCO NA COMPENSAÇÃO
            remessa.Append("0001"); //LOTE DE SERVIÇO
            remessa.Append("3"); //REGISTRO DETALHE
            remessa.AppendFormat("{0:00000}", sequencial); //NÚMERO SEQÜENCIAL DO REGISTRO NO LOTE
            remessa.Append("Q"); //CÓDIGO DO SEGMENTO DO REGISTRO DETALHE
            remessa.Append(" "); //USO EXCLUSIVO FEBRABAN/CNAB
            remessa.Append("01"); //CÓDIGO DE MOVIMENTO REMESSA
            remessa.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2"); //TIPO DE INSCRIÇÃO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); //NÚMERO DE INSCRIÇÃO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); //NOME DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //ENDEREÇO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //BAIRRO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda)); //CEP DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //CIDADE DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); //ESTADO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Direita)); //TIPO E Nº DE INSCRIÇÃO DO SACADOR/AVALISTA
            remessa.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita)); //NOME DO SACADOR/AVALISTA
            remessa.Append("000"); //CÓDIGO DO BANCO CORESPONDENTE NA COMPENSAÇÃO
            remessa.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita)); //USO EXCLUSIVO FEBRABAN/CNAB
            return remessa.ToString();
        }

        /// <summary>
        /// Segment R carrying the fine: code 2, starting the day after the due date, value times
        /// 100.
        /// </summary>
        private string GerarDetalheSegmentoR(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            sequencial++;

            remessa.AppendFormat("{0:000}", boleto.NumeroBanco);
            remessa.Append("0001");
            remessa.Append("3");
            remessa.AppendFormat("{0:00000}", sequencial);
            remessa.Append("R");
            remessa.Append(" ");
            remessa.Append("01");
            remessa.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda)); //N/A
            remessa.Append("2"); //CÓDIGO DA MULTA
            remessa.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); //DATA PARA COBRANÇA DA MULTA
            // With code 2 the value is taken as a percentage; 2.00 is written as 000000000000200.
            remessa.AppendFormat("{0:000000000000000}", (boleto.Multa * 100)); //PERCENTUAL OU VALOR A SER COBRANÇADO DA MULTA POR ATRASO
            remessa.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));
            remessa.Append(" ");
            remessa.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            remessa.Append("  ");
            remessa.Append("0");
            remessa.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            return remessa.ToString();
        }

        private string GerarTrailerLote(Entidades.MV_Boleto boleto, int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //CoDIGO DO BANCO NA COMPENSAÇÃO
            remessa.Append("0001"); //LOTE DE SERVIÇO
            remessa.Append("5");
            remessa.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // Batch record count includes the batch header and trailer, hence detail count plus 2.
            remessa.AppendFormat("{0:000000}", sequencial + 2);
            remessa.Append("000000");
            remessa.Append("00000000000000000");
            remessa.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));
            return remessa.ToString();
        }
        
        private string GerarTrailer(Entidades.MV_Boleto boleto, int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //CODIGO DO BANCO NA COMPENSAÇÃO
            remessa.Append("9999"); //CÓDIGO DO LOTE DE SERVIÇO
            remessa.Append("9");
            remessa.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            remessa.Append("000001");
            // File record count adds the file header and trailer to the batch's two, hence detail
            // count plus 4.
            remessa.AppendFormat("{0:000000}", sequencial + 4);
            remessa.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            remessa.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));
            return remessa.ToString();
        }

    }
}
