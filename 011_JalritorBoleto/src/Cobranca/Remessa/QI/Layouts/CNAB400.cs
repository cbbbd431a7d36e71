using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.QI.Layouts
{
    /// <summary>
    /// Builds one QI CNAB 400 remittance: header, one or two detail records per boleto, and
    /// trailer. Every record ends with a running record number starting at 1 in the header.
    /// </summary>
    class CNAB400
    {
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            var retorno = new MV_Arquivo();

            try
            {
                // The first boleto supplies header and Finnet file-name data. An empty list makes
                // this null and the header throws.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Example: day 07/03/24 and sequence 5 give QI07032405.REM. Sequences of
                        // 100 or more widen the name.
                        retorno.Nome = string.Format("QI{0:ddMMyy}{1:00}.REM", DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        retorno.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        retorno.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        retorno.Extensao = Extencion.REM;
                        break;
                }

                retorno.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    retorno.Diretorio = FuncoesHelper.GravarArquivoDisco(retorno.Conteudo, retorno.Nome, retorno.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }

        string GerarRemessa(MV_Boleto boleto)
        {
            var remessa = new StringBuilder();
            var sequencial = 0;

            remessa.AppendLine(this.GerarHeader(boleto, ref sequencial));
            remessa.Append(this.GerarDetalhe(ref sequencial));
            remessa.AppendLine(this.GerarTrailer(ref sequencial));

            return remessa.ToString();
        }

        string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            var retorno = new StringBuilder();

            sequencial += 1;

            //001 a 001 | Identificação do Registro Header = 0
            retorno.Append("0");
            //002 a 002 | Operação: REMESSA = 1
            retorno.Append("1");
            //003 a 009 | Literal de Remessa REMESSA
            retorno.Append("REMESSA");
            //010 a 011 | Código de Serviço: Cobrança = 01
            retorno.Append("01");
            //012 a 026 | Literal de Serviço – COBRANCA
            retorno.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            //027 a 046 | Código do Cedente / Código Banco junto ao Banco
            retorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita));
            //047 a 076 | Nome do Cedente
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            //077 a 079 | Número do Banco
            retorno.Append("329");
            //080 a 094 | Nome do Banco
            retorno.Append(FuncoesHelper.FormataCampo("QI SCD", 15, " ", AlinhametoValor.Esquerda));
            //095 a 100 | Data de Geração do Arquivo
            retorno.AppendFormat("{0:ddMMyy}", DateTime.Now);
            //101 a 108 | Complemento do Registro = BRANCOS
            retorno.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            //109 a 110 | Identificação do Sistema = MX
            retorno.Append("MX");
            //111 a 117 | Número Sequencial de Remessa
            retorno.AppendFormat("{0:0000000}", _remessaBoleto.SequenciaArquivo);
            //118 a 394 | Complemento do Registro = BRANCOS
            retorno.Append(FuncoesHelper.FormataCampo(" ", 277, " ", AlinhametoValor.Esquerda));
            //395 a 400 | Número Sequencial de Registro de 1 em 1
            retorno.AppendFormat("{0:000000}", sequencial);

            return retorno.ToString();
        }

        /// <summary>
        /// A boleto with an abatimento gets a second record with movement code 04 that carries the
        /// abatimento value. The entry record always reports zero abatimento.
        /// </summary>
        string GerarDetalhe(ref int sequencial)
        {
            var retorno = new StringBuilder();

            foreach (var item in _remessaBoleto.Boletos)
            {
                retorno.AppendLine(this.GerarDetalheBoleto(item, ref sequencial));

                if (item.ValorAbatimento > 0)
                    retorno.AppendLine(this.GerarDetalheBoleto(item, ref sequencial, true));
            }

            return retorno.ToString();
        }

        string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            var retorno = new StringBuilder();

            sequencial += 1;

            //001 a 001 | Identificação do Registro Detalhe = 1
            retorno.Append("1");
            //002 a 020 | Complemento do Registro = BRANCOS
            retorno.Append(FuncoesHelper.FormataCampo(" ", 19, " ", AlinhametoValor.Esquerda));
            //021 a 022 | Código da Carteira
            retorno.Append("00");
            //023 a 024 | Código da Ocorrência
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 2, "0", AlinhametoValor.Direita));
            //025 a 025 | Complemento de Registro
            retorno.Append("0");
            //026 a 029 | Prefixo da Agência
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita));
            //030 a 036 | Número da Conta Corrente
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita));
            //037 a 037 | Dígito da Conta Corrente
            retorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
            //038 a 062 | Seu Número – ID no sistema do banco
            retorno.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
            //063 a 065 | Código do Banco
            retorno.Append("329");

            // The fine is written as a percentage with two implied decimals in four digits.
            // Example: Multa 2 gives 0200. A Multa of 100 or more overflows the width.
            if (boleto.Multa > 0)
            {
                //Posição |Tamanho |Descrição
                //66 - 66 |02      |Código de multa: '2'
                retorno.Append("2");

                //67 - 70 |03      |Percentual a aplicar do campo valor do título: Com Mascara 0,9999
                retorno.AppendFormat("{0:0000}", boleto.Multa * 100);
            }
            else
            {
                //Posição |Tamanho |Descrição
                //66 - 66 |02      |Código de multa: '0'
                retorno.Append("0");

                //67 - 70 |03      |Percentual a aplicar do campo valor do título: Com Mascara 0,9999
                retorno.Append("0000");
            }


            // Columns 71–93 hold our number only when the company issues the slip. When the bank
            // issues it, the field is zero-filled and the bank assigns it. Any other Emitente
            // skips 23 columns.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    //Posição |Tamanho |Descrição
                    //71 - 82 |12      |Nosso Número
                    retorno.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));

                    //Posição |Tamanho |Descrição
                    //83 - 92 |10      |Complemento/Branco
                    retorno.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));

                    //Posição |Tamanho |Descrição
                    //93 - 93 |1       |Identificação – '2'/Empresa
                    retorno.Append("2");
                    break;
                case Emitente.Banco:
                    //Posição |Tamanho |Descrição
                    //71 - 81 |11      |Identificação do Título no Banco (Nosso Número)
                    retorno.Append(FuncoesHelper.FormataCampo("0", 11, "0", AlinhametoValor.Direita));

                    //Posição |Tamanho |Descrição
                    //82 - 82 |1       |Dígito Verificador
                    retorno.Append(" ");

                    //Posição |Tamanho |Descrição
                    //83 - 92 |10      |Complemento/Branco
                    retorno.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));

                    //Posição |Tamanho |Descrição
                    //93 - 93 |1       |Identificação – '1'/banco
                    retorno.Append("1");
                    break;
            }

            //Posição |Tamanho |Descrição
            //94 - 108 |15      |Uso do Banco (Branco)
            retorno.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Esquerda));

            //Posição |Tamanho |Descrição
            //109 - 110 |2       |Código da Remessa:
            // Registro Tipo de Remessa
            //01 Entrada de Títulos - São obrigatórios/enviados rateios no mínimo em 2 classes.
            //04 Concessão de Abatimento - Só envia rateio na classe de Origem 6
            if (abatimento)
                retorno.Append("04");
            else
                retorno.Append("01");

            //Posição |Tamanho |Descrição
            //111 - 120 |10      |Número do Documento - ID
            retorno.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));

            //Posição |Tamanho |Descrição
            //121 - 126 |06      |Vencimento do Título = "ddmmaa" ou "000000" (a vista)
            retorno.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);

            //Posição |Tamanho |Descrição
            //127 - 139 |13      |Valor do Título
            retorno.AppendFormat("{0:0000000000000}", boleto.Valor * 100);

            //Posição |Tamanho |Descrição
            //140 - 142 |03      |Número do banco da cobrança: '000'
            retorno.Append("000");

            //Posição |Tamanho |Descrição
            //143 - 147 |05      |Prefixo da Agência de Cobrança: '00000'
            retorno.Append("00000");

            //Posição |Tamanho |Descrição
            //148 - 149 |02      |Espécie do Título
            retorno.Append("01");

            //Posição |Tamanho |Descrição
            //150 - 150 |01      |Aceite:
            //"A"= Aceito
            //"N"= Não Aceito
            retorno.Append("N");

            //Posição |Tamanho |Descrição
            //151 - 156 |06      |Data Emissão - ddmmaa
            retorno.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);

            //Posição |Tamanho |Descrição
            //157 - 158 |02      |Código do Prazo: '06' para três prazos ou '00' para boleto simples
            if (boleto.Protesto)
            {
                // With protest the prazo code 06 is followed by the protest days. Otherwise both
                // two-digit fields are 00.
                retorno.Append("06");
                retorno.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                retorno.Append("00");
                retorno.Append("00");
            }

            //Posição |Tamanho |Descrição
            //161 - 173 |13      |Valor de Juros
            retorno.AppendFormat("{0:0000000000000}", (boleto.Valor * boleto.JurosMora / 100).Round(2) * 100);

            //Posição |Tamanho |Descrição
            //174 - 179 |06      |Data limite para conceder desconto - ddmmaa
            retorno.Append("000000");

            //Posição |Tamanho |Descrição
            //180 - 192 |13      |Valor do Desconto
            retorno.Append("0000000000000");

            //Posição |Tamanho |Descrição
            //193 - 205 |13      |Valor do IOF retido na fonte pelo Banco
            retorno.Append("0000000000000");

            //Posição |Tamanho |Descrição
            //206 - 218 |13      |Valor do Abatimento
            if (abatimento)
                retorno.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);
            else
                retorno.Append("0000000000000");

            //Posição |Tamanho |Descrição
            //219 - 220 |2       |Código de inscrição do Sacado
            retorno.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");

            //Posição |Tamanho |Descrição
            //221 - 234 |14      |Número da Inscrição do Sacado
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));

            //Posição |Tamanho |Descrição
            //235 - 274 |40      |Nome do Sacado
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());

            //Posição |Tamanho |Descrição
            //275 - 314 |40      |Endereço do Sacado
            retorno.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());

            //Posição |Tamanho |Descrição
            //315 - 326 |12      |Bairro do Sacado
            retorno.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));

            //Posição |Tamanho |Descrição
            //331 - 335 |08      |CEP do Sacado: 08 posições
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Direita));

            //Posição |Tamanho |Descrição
            //336 - 395 |60      |Nome do Sacador / Avalista, neste caso, o de PJ.
            retorno.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 60, " ", AlinhametoValor.Esquerda).ToUpper());

            //Posição |Tamanho |Descrição
            //395 - 400 |06      |Número Sequencial de Registro de 1 em 1
            retorno.AppendFormat("{0:000000}", sequencial);

            return retorno.ToString();
        }

        /// <summary>
        /// The trailer is written as a 9, 393 blanks and the last record number, which also equals
        /// the total number of records in the file.
        /// </summary>
        string GerarTrailer(ref int sequencial)
        {
            var retorno = new StringBuilder();

            sequencial += 1;

            //Posição   Tamanho   Descrição   Texto
            retorno.Append("9");
            retorno.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            retorno.AppendFormat("{0:000000}", sequencial);

            return retorno.ToString();
        }
    }
}
