using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Safra.Layouts
{
    /// <summary>
    /// Builds one Safra CNAB 240 remittance from the boletos in the given remessa: file header, a
    /// single batch (lote 0001) with its header, detail segments and trailer, then the file
    /// trailer.
    /// </summary>
    class CNAB240
    {
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            var retorno = new MV_Arquivo();

            try
            {
                // The first boleto supplies the bank, account and issuer data used in the file
                // name and in every header and trailer, so all boletos in one remessa are expected
                // to share them. An empty list leaves this null and the header build throws.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Example: month code from MesArquivo, then day 07 and sequence 12 give
                        // "<month>070012.CRM". Sequences above 9999 widen the name rather than
                        // being cut.
                        retorno.Nome = string.Format("{0}{1:dd}{2:0000}.CRM", FuncoesHelper.MesArquivo(), DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        retorno.Extensao = Extencion.CRM;
                        break;

                    case TipoArquivo.Finnet:
                        retorno.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        retorno.Extensao = Extencion.REM;
                        break;
                }

                // Any TipoArquivo other than the two cases leaves Nome and Extensao unset, yet the
                // content is still built.
                retorno.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    retorno.Diretorio = FuncoesHelper.GravarArquivoDisco(retorno.Conteudo, retorno.Nome, retorno.Extensao);
            }
            catch (Exception ex)
            {
                // Rewraps any failure with the same message and keeps the original as the inner
                // exception.
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }

        /// <summary>
        /// Records are written in the order the format requires. The detail count in sequencial is
        /// only known after GerarDetalhe runs, so both trailers must be built after it.
        /// </summary>
        string GerarRemessa(MV_Boleto boleto)
        {
            var remessa = new StringBuilder();
            var sequencial = 0;

            remessa.AppendLine(this.GerarHeader(boleto));
            remessa.AppendLine(this.GerarHeaderLote(boleto));
            // Append rather than AppendLine, because GerarDetalhe already ends every segment with
            // a line break.
            remessa.Append(this.GerarDetalhe(ref sequencial));
            remessa.AppendLine(this.GerarTrailerLote(boleto, sequencial));
            remessa.AppendLine(this.GerarTrailer(boleto, sequencial));

            return remessa.ToString();
        }

        string GerarHeader(MV_Boleto boleto)
        {
            var retorno = new StringBuilder();
            //001 Código do Banco
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("0000");
            //003 Tipo de registro
            retorno.Append("0");
            //004 Brancos
            retorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            //005 Tipo de Inscrição
            retorno.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            //006 Número de Inscrição
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            //007 Brancos
            retorno.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda));
            //008 Agência Mantenedora da Conta
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            //009 Dígito Verificador da Agência
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            //010 Número da Conta Corrente
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            //011 Dígito Verificador da Conta
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            //012 Dígito Verificador da Ag/Conta
            retorno.Append("0");
            //013 Nome da Empresa
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            //014 Nome do Banco
            retorno.Append(FuncoesHelper.FormataCampo("BANCO SAFRA", 30, " ", AlinhametoValor.Esquerda));
            //015 Brancos
            retorno.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            //016 Código Remessa / Retorno
            retorno.Append("1");
            //017 Data de Criação do Arquivo
            retorno.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            //018 Hora de Geração do Arquivo
            retorno.AppendFormat("{0:HHmmss}", DateTime.Now);
            //019 Número Sequencial do Arquivo
            retorno.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            //020 Número da Versão do Layout
            retorno.Append("090");
            //021 Densidade do Arquivo
            retorno.Append("00000");
            //022 Para Uso Reservado do Banco
            retorno.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return retorno.ToString();
        }

        string GerarHeaderLote(MV_Boleto boleto)
        {
            var retorno = new StringBuilder();
            //001 Código do Banco
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("0001");
            //003 Tipo de registro
            retorno.Append("1");
            //004 Tipo de Operação
            retorno.Append("R");
            //005 Tipo do Serviço
            retorno.Append("01");
            //006 Brancos
            retorno.Append("  ");
            //007 Número da Versão do Layout
            retorno.Append("048");
            //008 Brancos
            retorno.Append(" ");
            //009 Tipo de Inscrição
            retorno.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            //010 Número de Inscrição
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            //011 Brancos
            retorno.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda));
            //012 Agência Mantenedora da Conta
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            //013 Dígito Verificador da Agência
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            //014 Número da Conta Corrente
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            //015 Dígito Verificador da Conta
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            //016 Dígito Verificador da Ag/Conta
            retorno.Append(" ");
            //017 Nome da Empresa
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            //018 Brancos
            retorno.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));
            //019 Número Remessa
            retorno.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            //020 Data de Gravação Remessa
            retorno.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            //021 Data do Crédito
            retorno.Append("00000000");
            //022 Para Uso Reservado do Banco
            retorno.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return retorno.ToString();
        }

        /// <summary>
        /// Writes P and Q for each boleto, plus R only when there is a fine. Each segment
        /// increments sequencial, so on return it holds the number of detail records in the batch.
        /// </summary>
        string GerarDetalhe(ref int sequencial)
        {
            var retorno = new StringBuilder();

            foreach (var item in _remessaBoleto.Boletos)
            {
                retorno.AppendLine(this.GerarDetalheSegmentoP(item, ref sequencial));
                retorno.AppendLine(this.GerarDetalheSegmentoQ(item, ref sequencial));

                if (item.Multa > 0)
                    retorno.AppendLine(this.GerarDetalheSegmentoR(item, ref sequencial));
            }

            return retorno.ToString();
        }

        /// <summary>
        /// Segment P carries the title data: nosso número, due date, amount, interest, discount and
        /// protest. Its record number in the batch comes from the shared counter.
        /// </summary>
        string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            var retorno = new StringBuilder();
            //001 Código do Banco
            sequencial += 1;
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("0001");
            //003 Tipo de registro
            retorno.Append("3");
            //004 Nro seq registro lote
            retorno.AppendFormat("{0:00000}", sequencial);
            //005 cód segmento do reg detalhe
            retorno.Append("P");
            //006 Brancos
            retorno.Append(" ");
            //007 Cód mov remessa
            retorno.Append("01");
            //008 Agência Mantenedora da Conta
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            //009 Dígito Verificador da Agência
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            //010 Número da Conta Corrente
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            //011 Dígito Verificador da Conta
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            //012 Dígito da Ag/Conta
            retorno.Append(" ");
            //013 Nosso Número
            retorno.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, "0", AlinhametoValor.Direita));
            //014 Carteira
            retorno.Append("1");
            //015 Modalidade
            retorno.Append("0");
            //016 Brancos
            retorno.Append(" ");
            //017 Cobrança

            switch (boleto.Emitente)
            {
                // The two appended characters fill the cobrança field pair, which is 2,2 when the
                // company issues the slip and 1,1 when the bank does. Any other Emitente writes
                // neither and shifts every later column.
                case Emitente.Cedente:
                    retorno.Append("2");
                    retorno.Append("2");
                    break;
                case Emitente.Banco:
                    retorno.Append("1");
                    retorno.Append("1");
                    break;
            }

            //018 Nro documento do titular
            retorno.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            //019 Vencimento
            retorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            //020 Valor nominal do título/documento
            retorno.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            //021 Agência encarregada da tela na Câmara de Compensação
            retorno.Append("00000");
            //022 DV - Código cfe numeração.
            retorno.Append(" ");
            //023 Espécie do documento
            retorno.Append("03");
            //024 Aceite
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            // A blank Aceite is written back onto the boleto as "N", so the caller's object
            // changes.
            retorno.Append(boleto.Aceite);
            //025 Data de emissão do documento
            retorno.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            //026 Código dos Juros Mora
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3;
            // The default code 3 is stored on the boleto even when there is no interest. Interest
            // is only described when JurosMora is positive.
            if (boleto.JurosMora > 0)
            {
                // Only the last digit of a multi-digit code survives the one-column field, if
                // FormataCampo cuts on the right.
                retorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                //027 Data dos Juros Mora
                retorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                //028 Juros de Mora
                if (boleto.CodigoJurosMora == 1)
                {
                    // Code 1 turns a percentage into a daily money amount; JurosMora on the boleto
                    // is left as it was. Example: Valor 1500.00 and JurosMora 0.033 give 0.50,
                    // written as 000000000000050.
                    var jurosMoraValor = (boleto.Valor * boleto.JurosMora / 100).Round(2);
                    retorno.AppendFormat("{0:000000000000000}", jurosMoraValor * 100);
                }
                else
                {
                    retorno.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
                }
            }
            else
            {
                //026 Código dos Juros Mora
                retorno.Append("3");
                //027 Data dos Juros Mora
                retorno.Append("00000000");
                //028 Juros de Mora
                retorno.Append("000000000000000");
            }
            //029 Código do Desconto 1
            retorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            // Code values 1 and 2 send a fixed value or a percentage. Codes 3 and 4 send a daily
            // amount from a monthly rate on the title value; 5 sends the monthly rate split per
            // day. Any other positive code writes a date and a zero value.
            if (boleto.CodigoDesconto > 0)
            {
                //030 Data do Desconto 1
                retorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                //031 Valor/Percentual a ser Concedido
                switch (boleto.CodigoDesconto)
                {
                    case 1: retorno.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100); break;
                    case 2: retorno.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100); break;
                    // Example: Valor 3000.00 and DescontoAntecipacao 1.5 give 3000 × 1.5 / 100 /
                    // 30 = 1.50, written as 000000000000150.
                    case 3: case 4: retorno.AppendFormat("{0:000000000000000}", (boleto.Valor * boleto.DescontoAntecipacao / 100 / 30).Round(2) * 100); break;
                    case 5: retorno.AppendFormat("{0:000000000000000}", (boleto.DescontoAntecipacao / 30).Round(2) * 100); break;
                    default: retorno.Append("000000000000000"); break;
                }
            }
            else
            {
                //030 Data do Desconto 1
                retorno.Append("00000000");
                //031 Valor/Percentual a ser Concedido
                retorno.Append("000000000000000");
            }
            //032 Valor do IOF a ser Recolhido
            retorno.Append("000000000000000");
            //033 Valor do Abatimento
            retorno.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            //034 Identificação do Título na Empresa
            retorno.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
            //035 Código para Protesto
            if (boleto.Protesto)
            {
                // With protest enabled the code comes from CodigoProtesto; without it, code 3 and
                // zero days are written.
                retorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                //036 Número de Dias para Protesto
                retorno.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                retorno.Append("3");
                retorno.Append("00");
            }
            //037 Código para Baixa/Devolução
            retorno.Append("0");
            //038 Número de Dias para Baixa/Devolução
            retorno.Append("   ");
            //039 Código da Moeda
            retorno.Append("09");
            //040 Cobrança Bancária
            retorno.Append("0000000000");
            //041 Uso do Banco
            retorno.Append(" ");

            return retorno.ToString();
        }

        /// <summary>
        /// Segment Q carries payer and drawer data. Name, address, district and city are
        /// upper-cased after padding.
        /// </summary>
        string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            var retorno = new StringBuilder();
            //001 Código do Banco
            sequencial += 1;
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("0001");
            //003 Tipo de registro
            retorno.Append("3");
            //004 Nro seq registro lote
            retorno.AppendFormat("{0:00000}", sequencial);
            //005 cód segmento do reg detalhe
            retorno.Append("Q");
            //006 Brancos
            retorno.Append(" ");
            //007 Cód mov remessa
            retorno.Append("01");
            //008 Tipo de Inscrição
            retorno.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            //009 Número de Inscrição
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            //010 Nome
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            //011 Endereço
            retorno.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            //012 Bairro
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            //013 CEP
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, " ", AlinhametoValor.Esquerda));
            //014 Cidade
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            //015 UF
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            // Drawer fields are filled only when the drawer has a name. Otherwise zeros and blanks
            // keep the columns aligned.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                //016 Tipo de Inscrição do Sacador/Avalista
                retorno.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                //017 Número de Inscrição do Sacador/Avalista
                retorno.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                //018 Nome do Sacador/Avalista
                retorno.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                //016 Tipo de Inscrição do Sacador/Avalista
                retorno.Append("0");
                //017 Número de Inscrição do Sacador/Avalista
                retorno.Append("000000000000000");
                //018 Nome do Sacador/Avalista
                retorno.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            }
            //019 Código do Banco Correspondente na Compensação
            retorno.Append("000");
            //020 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return retorno.ToString();
        }

        /// <summary>
        /// Segment R is written only when Multa &gt; 0. It sends fine code 2, meaning a percentage,
        /// starting the day after the due date.
        /// </summary>
        string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            var retorno = new StringBuilder();
            //001 Código do Banco
            sequencial += 1;
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("0001");
            //003 Tipo de registro
            retorno.Append("3");
            //004 Nro seq registro lote
            retorno.AppendFormat("{0:00000}", sequencial);
            //005 cód segmento do reg detalhe
            retorno.Append("R");
            //006 Brancos
            retorno.Append(" ");
            //007 Cód mov remessa
            retorno.Append("01");
            //008 Desconto 2
            retorno.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            //009 Código dam Multa
            retorno.Append("2");
            //010 Data da Multa
            retorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
            //011 Valor/Percentual a ser Aplicado
            retorno.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            //012 Informação ao Pagador
            retorno.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));
            //013 Desconto 3
            retorno.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));
            //014 Mensagem 3
            retorno.Append(" ");
            //015 Mensagem 4
            retorno.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            //016 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append("  ");
            //017 Código da Ocorrência Pagador
            retorno.Append("0");
            //018 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            return retorno.ToString();
        }

        /// <summary>
        /// Only the record count and the zero totals are sent. valorTotal is computed but not
        /// written. The boleto only supplies the bank code.
        /// </summary>
        string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            var retorno = new StringBuilder();

            decimal valorTotal = _remessaBoleto.Boletos.Sum(x => x.Valor).Round(2);

            //001 Código do Banco
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("0001");
            //003 Tipo de Registro
            retorno.Append("5");
            //004 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            //005 Quantidade de Registros do Lote
            retorno.AppendFormat("{0:000000}", sequencial + 2);
            //006 Qtde de Títulos em Cobrança
            retorno.Append("000000");
            //007 Valor Total dos Títulos em Carteiras
            retorno.Append("00000000000000000");
            //008 Quantidade Título em Cobrança
            retorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //009 Valor Total dos Títulos em Cobrança
            retorno.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            //010 Quantidade Título em Cobrança
            retorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //011 Valor Total dos Títulos em Cobrança
            retorno.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            //012 Quantidade Título em Cobrança
            retorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //013 Valor Total dos Títulos em Cobrança
            retorno.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            //014 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            //015 Número Aviso Lançamento
            retorno.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));

            return retorno.ToString();
        }

        /// <summary>
        /// The only batch is declared as 000001.
        /// </summary>
        string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            var retorno = new StringBuilder();
            //001 Código do Banco
            retorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //002 Lote de Serviço
            retorno.Append("9999");
            //003 Tipo de Registro
            retorno.Append("9");
            //004 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            //005 Quantidade de Lotes do Arquivo
            retorno.Append("000001");
            //006 Quantidade de Registros no Arquivo
            retorno.AppendFormat("{0:000000}", sequencial + 4);
            //007 Qtde de contas conciliação
            retorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //008 Uso Exclusivo FEBRABAN/CNAB
            retorno.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return retorno.ToString();
        }
    }
}
