using Evvavex.Util;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.CitiBank.Layouts
{
    /// <summary>
    /// Classe de geração do layout CNAB400 para o Banco CitiBank.
    /// </summary>
    internal class CNAB400
    {
        /// <summary>
        /// Builds one CNAB 400 remittance file: header, one or two detail records per slip,
        /// trailer; every record ends with its six-digit sequence number.
        /// </summary>
        private Entidades.MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(Entidades.MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            var arquivo = new MV_Arquivo();
            try
            {
                // Header and file name come from the first slip; an empty list throws on the first
                // dereference.
                Entidades.MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        arquivo.Nome = string.Format("{0}{1}{2:dd}.CRM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), FuncoesHelper.MesArquivo(), DateTime.Now); //"CCCCC"+MMM+DD
                        arquivo.Extensao = Extencion.CRM;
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
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(Entidades.MV_Boleto boleto)
        {
            var remessa = new StringBuilder();
            // Shared record counter across header, details and trailer, so the header is record 1
            // and the trailer holds the total.
            int sequencial = 0;

            remessa.AppendLine(GerarHeader(boleto, ref sequencial));
            remessa.Append(GerarDetalhe(ref sequencial));
            remessa.AppendLine(GerarTrailer(ref sequencial));

            return remessa.ToString();
        }

        private string GerarHeader(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            sequencial++;

            remessa.Append("0"); //TIPO DE REGISTRO
            remessa.Append("1"); //IDENTIFICAÇÃO DO REGISTRO  
            remessa.Append("REMESSA"); //CÓDIGO DE REMESSA
            remessa.Append("01"); //CÓDIGO DE SERVIÇO
            remessa.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda)); //IDENTIFICAÇÃO
            // Written without padding, so the combined length of Emi_ID and Carteira must already
            // match the field width or every later column shifts.
            remessa.Append(boleto.Emi_ID + boleto.Carteira); //CÓDIGO DO CEDENTE
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //NOME DO CEDENTE
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //CÓDIGO DO BANCO
            remessa.Append(FuncoesHelper.FormataCampo("CITIBANK", 15, " ", AlinhametoValor.Esquerda)); //NOME DO BANCO
            remessa.AppendFormat("{0:ddMMyy}", DateTime.Now); //DATA DE GERAÇÃO
            remessa.Append("01600"); //DENSIDADE DE GRAVAÇÃO EM BPI
            remessa.Append("BPI"); //UNIDADE DE DENSIDADE
            remessa.Append(FuncoesHelper.FormataCampo(" ", 286, " ", AlinhametoValor.Esquerda)); //BRANCOS
            remessa.AppendFormat("{0:000000}", sequencial); //NÚMERO SEQÜENCIAL DO REGISTRO
            return remessa.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();

            foreach (Entidades.MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                remessa.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));
                // A rebate produces a second record for the same slip with occurrence 04 and the
                // rebate value; the first record always registers the slip with 01.
                if (boleto.ValorAbatimento > 0)
                    remessa.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));
            }

            return remessa.ToString();
        }

        private string GerarDetalheBoleto(Entidades.MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder remessa = new StringBuilder();
            sequencial++;

            remessa.Append("1"); //TIPO DE REGISTRO
            // Unlike the 240 layouts, only an exact length of 11 counts as an individual; any
            // other length, null included, gives company code 02.
            remessa.Append(boleto.Emi_CNPJ?.Length == 11 ? "01" : "02"); //CÓDIGO DE INSCRIÇÃO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //NÚMERO DE INSCRIÇÃO
            remessa.Append(boleto.Emi_ID + boleto.Carteira); //CÓDIGO DO CEDENTE
            remessa.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda)); //USO DA EMPRESA
            remessa.Append("00"); //ZEROS
            // NossoNumero is padded on the left side of the value here, the opposite of the 240
            // layout.
            remessa.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Esquerda)); //SEU NÚMERO
            remessa.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda)); //BRANCOS
            remessa.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); //DATA DO DESCONTO
            remessa.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Esquerda)); //VALOR DO DESCONTO
            remessa.Append(FuncoesHelper.FormataCampo("0", 3, "0", AlinhametoValor.Esquerda)); //ZEROS
            remessa.Append(FuncoesHelper.FormataCampo("0", 3, "0", AlinhametoValor.Esquerda)); //ZEROS
            if (boleto.Carteira == "112" || boleto.Carteira == "113")
                remessa.Append("1"); //MOEDA
            else
                remessa.Append("2"); //MOEDA
            if (abatimento)
                remessa.Append("04"); //CÓDIGO DE OCORRÊNCIA
            else
                remessa.Append("01"); //CÓDIGO DE OCORRÊNCIA
            remessa.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda)); //IDENTIFICAÇÃO DO TÍTULO
            remessa.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); //DATA DE VENCIMENTO
            remessa.AppendFormat("{0:0000000000000}", (boleto.Valor * 100)); //VALOR DO TÍTULO
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco); //NÚMERO DO BANCO
            remessa.Append("00000"); //ZEROS
            // An issuer value other than Cedente or Banco writes nothing and shifts the record.
            switch (boleto.Emitente)
            {
                case UtilBoleto.Emitente.Cedente:
                    remessa.Append("07"); //ESPÉCIE DO TÍTULO
                    break;
                case UtilBoleto.Emitente.Banco:
                    remessa.Append("01"); //ESPÉCIE DO TÍTULO
                    break;
            }
            remessa.Append("N"); //IDENTIFICAÇÃO
            remessa.AppendFormat("{0:ddMMyy}", boleto.DataDocumento); //DATA DO DOCUMENTO
            if (boleto.Protesto)
            {
                remessa.AppendFormat("{0:00}", boleto.CodigoProtesto); //CÓDIGO PARA PROTESTO
                remessa.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //NÚMERO DE DIAS PARA PROTESTO
            }
            else
            {
                remessa.Append("00"); //CÓDIGO PARA PROTESTO
                remessa.Append("00"); //NÚMERO DE DIAS PARA PROTESTO
            }
            // Daily interest as percentage of face value, formatted with two decimals and the
            // separator stripped, giving 13 digits in cents. Both "." and "," are removed so the
            // result does not depend on the current culture.
            remessa.Append((boleto.Valor * boleto.JurosMora / 100).ToString("00000000000.00").Replace(".", "").Replace(",", "")); //JUROS POR DIA DE ATRASO
            remessa.Append("000000"); //DATA LIMITE PARA CONCESSÃO DESCONTO
            if (boleto.CodigoDesconto > 0)
            {
                // A positive code other than 1 or 2 writes no discount value and shifts the
                // record.
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        remessa.AppendFormat("{0:0000000000000}", (boleto.DescontoPontualidadeValor * 100)); //VALOR DESCONTO A SER CONCEDIDO
                        break;
                    case 2:
                        remessa.AppendFormat("{0:0000000000000}", (boleto.DescontoPontualidadePercentual * 100)); //VALOR DESCONTO A SER CONCEDIDO
                        break;
                }
            }
            else
            {
                remessa.Append("0000000000000"); //VALOR DESCONTO A SER CONCEDIDO
            }
            remessa.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Esquerda)); //VALOR DO IOF
            if (abatimento)
                remessa.AppendFormat("{0:0000000000000}", (boleto.ValorAbatimento * 100)); //VALOR DO ABATIMENTO
            else
                remessa.Append("0000000000000"); //VALOR DO ABATIMENTO
            remessa.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02"); //CÓDIGO DE INSCRIÇÃO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita)); //NÚMERO DE INSCRIÇÃO
            remessa.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_NomeRazaoSocial).Replace("&", "E"), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //NOME DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim()), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //ENDEREÇO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda).ToUpper()); //BAIRO DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda)); //CEP DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //CIDADE DO SACADO
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); //ESTADO DO SACADO
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
                remessa.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Aval_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda)); //NOME DO SACADO/AVALISTA
            else
                remessa.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda)); //NOME DO SACADO/AVALISTA
            remessa.Append("  "); //USO DA EMPRESA
            remessa.Append("9"); //USO DO BANCO
            remessa.AppendFormat("{0:000000}", sequencial); //SEQÜÊNCIA DE REGISTRO

            return remessa.ToString();
        }

        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder remessa = new StringBuilder();
            // Trailer takes the next number, which equals the total records in the file.
            sequencial = sequencial + 1;

            remessa.Append("9"); //TIPO DE REGISTRO
            remessa.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda)); //BRANCOS
            remessa.AppendFormat("{0:000000}", sequencial); //SEQÜÊNCIA DE REGISTRO
            return remessa.ToString();
        }
    }
}
