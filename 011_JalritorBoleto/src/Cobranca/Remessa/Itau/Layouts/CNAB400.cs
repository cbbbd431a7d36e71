using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Itau.Layouts
{
    /// <summary>
    /// Builds a CNAB 400 remittance: header, one detail record per slip with an optional fine
    /// record after it, then the trailer.
    /// </summary>
    internal class CNAB400
    {
        MV_RemessaBoleto _remessaBoleto;
        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }


        /// <summary>
        /// Naming, disk writing and error wrapping work as in the 240 builder; the first slip again
        /// supplies the header fields.
        /// </summary>
        internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
        {
            Jalritor.Boleto.Entidades.MV_Arquivo arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();
            try
            {
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        arquivo.Nome = string.Format("{0}{1:dd}{2:0000}.CRM", UtilBoleto.FuncoesHelper.MesArquivo(), DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }
                arquivo.Conteudo = GerarRemessa(boleto);
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            // A single counter numbers every record from 1, header included, and goes into the
            // last six columns of each line.
            int sequencial = 0;

            sb.AppendLine(GerarHeader(boleto, ref sequencial));
            sb.Append(GerarDetalhe(ref sequencial));
            sb.AppendLine(GerarTrailer(ref sequencial));

            return sb.ToString();
        }

        /// <summary>
        /// The counter is incremented first, so the header is always record 000001.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            sequencial++;
            StringBuilder sb = new StringBuilder();

            sb.Append("0"); //Tipo do Registro
            sb.Append("1"); //Código da Operação - Remessa
            sb.Append("REMESSA"); //Literal de Remessa
            sb.Append("01"); //Código do Tipo de Serviço
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda)); //Descrição do Tipo de Serviço
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita)); //Agência
            sb.Append("00"); //Zeros
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Conta, 5, "0", AlinhametoValor.Direita));  // N° da Conta
            // The check digit is zero-padded here, while the 240 layout pads it with a blank.
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita)); // DAC
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda)); // Brancos
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); // Nome da Empresa
            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("BANCO ITAU SA", 15, " ", AlinhametoValor.Esquerda)); // Nome do Banco
            sb.AppendFormat("{0:ddMMyy}", DateTime.Now); // Data de Emissão
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 294, " ", AlinhametoValor.Esquerda)); // Brancos
            sb.AppendFormat("{0:000000}", sequencial); // Nº Seqüencial do Registro

            return sb.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));
                if (boleto.Multa > 0)
                    sb.AppendLine(GerarDetalheRegistroMulta(boleto, ref sequencial));
            }

            return sb.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;

            sb.Append("1"); // Tipo do Registro
            sb.Append((boleto.Emi_CNPJ?.Length <= 11) ? "01" : "02"); // Cód. Inscrição
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //Nñ de Inscrição da Empresa
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita)); // Agência
            sb.Append("00"); // Zeros
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Conta, 5, "0", AlinhametoValor.Direita));  // N° da Conta
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita)); // DAC
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Esquerda)); // Brancos
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 4, "0", AlinhametoValor.Direita)); // Instrução/Alegação
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda)); // Uso da Empresa
            // Takes up to 8 characters starting at index 3 of NossoNumero, right-aligned in an
            // 8-column field.
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(TextoHelper.Substring(boleto.NossoNumero, 3, 8), 8, " ", AlinhametoValor.Direita)); // Nosso Número
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Direita)); //Quantidade de Moeda(13)
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(TextoHelper.Substring(boleto.Carteira, 0, 3), 3, " ", AlinhametoValor.Direita)); //Nº da Carteira
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Esquerda)); //Brancos
            sb.Append("I"); //Carteira
            sb.Append("01"); //Cód. de Ocorrência
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda)); //Nº do Documento
            sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); //Vencimento
            sb.AppendFormat("{0:0000000000000}", boleto.Valor * 100); //Valor do Título
            sb.Append("341"); //Cód. do Banco
            sb.Append("00000"); //Agência Cobradora
            sb.Append("01"); //Espécie de Título
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            // Written unpadded, so an acceptance value longer than one character shifts every
            // later column.
            sb.Append(boleto.Aceite); //A (Aceite) / N (Não Aceite)
            sb.AppendFormat("{0:ddMMyy}", boleto.DataDocumento); //Data de Emissão
            // The slip's protest code goes out as it is, with no default of 3 as in the 240
            // layout.
            sb.AppendFormat("{0:00}", boleto.CodigoProtesto); // Cód. Protes
            sb.Append("00"); //Prazo
            // Turns the slip's JurosMora from a percentage into an amount, as in the 240 builder;
            // the slip keeps its percentage.
            var jurosMoraValor = (boleto.Valor * boleto.JurosMora / 100).Round(2);
            sb.AppendFormat("{0:0000000000000}", jurosMoraValor * 100); // Juros de 1 Dia
            // Here the discount is a plain percentage of the face value, not divided by 30.
            // Example: 300.00 at 3 gives 9.00, written as 900.
            if (boleto.DescontoAntecipacao > 0)
            {
                sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); //Data Limite para Concessão de Desconto
                sb.AppendFormat("{0:0000000000000}", ((boleto.Valor * boleto.DescontoAntecipacao / 100).Round(2) * 100)); //Valor do Desconto
            }
            else
            {
                sb.Append("000000"); // Data Limite para Concessão de Desconto
                sb.Append("0000000000000"); //Valor do Desconto
            }
            sb.Append("0000000000000"); //IOF (13)
            sb.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100); //Valor do Abatimento
            sb.Append((boleto.Cli_CPFCNPJ?.Length <= 11) ? "01" : "02"); // CPF/CNPJ do Cliente
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita)); // N° de Inscrição do Cliente
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome do Cliente
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda)); //Brancos(10)
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); // Endereço do Cliente
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda).ToUpper()); //Bairro
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Direita)); // Cep
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //Cidade
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); //UF
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //Nome do Sacador/Avalista
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Esquerda)); //Brancos
            sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); //Data de Mora
            // Protest code 10 forces a zero term, whatever NumeroDiasProtesto holds.
            if (boleto.CodigoProtesto == 10)
                sb.Append("00"); //Prazo (2)
            else
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //Prazo (2)
            sb.Append(" "); //Brancos
            sb.AppendFormat("{0:000000}", sequencial); //Nº Sequencial do Registro

            return sb.ToString();
        }

        private string GerarDetalheRegistroMulta(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;

            sb.Append("2"); // Tipo de Registro
            sb.Append("2"); // Cód. da Multa
            // The fine date uses an eight-digit year here, while the other dates in this layout
            // use six.
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); // Data da Multa
            sb.AppendFormat("{0:0000000000000}", (boleto.Multa * 100)); // Percentual por Atraso
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 371, " ", AlinhametoValor.Esquerda)); // Brancos
            sb.AppendFormat("{0:000000}", sequencial); //Nº Sequencial do Registro

            return sb.ToString();
        }

        /// <summary>
        /// The trailer takes the next number, so its value is the total record count.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;

            sb.Append("9"); //Tipo do Registro
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:000000}", sequencial); //Nº Sequencial do Registro

            return sb.ToString();
        }
    }
}
