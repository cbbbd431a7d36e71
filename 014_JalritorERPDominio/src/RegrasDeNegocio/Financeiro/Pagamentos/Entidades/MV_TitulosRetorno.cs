using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades
{
    /// <summary>
    /// Entidade para os dados do títulos gerados por retorno de banco
    /// </summary>
    public class MV_TitulosRetorno
    {
        /// <summary>
        /// Obtem ou define o código do banco
        /// </summary>
        public int CodBancos { get; set; }

        /// <summary>
        /// Obtem ou define o código do título financeiro
        /// </summary>
        public int CodFinanceiroTitulos { get; set; }

        /// <summary>
        /// Obtem ou define o código do pagamento retorno
        /// </summary>
        public int CodFinanceiroTitulosPagamentosRetornos { get; set; }

        /// <summary>
        /// Obtem ou define o número do título
        /// </summary>
        public string Numero { get; set; }

        /// <summary>
        /// Obtem ou define o nome do arquivo de retorno para importação
        /// </summary>
        public string NomeArquivo { get; set; }

        /// <summary>
        /// Obtem ou define o número de impressão do título financeiro a partir do código de barras
        /// </summary>
        public string NumeroImpressao { get; set; }

        /// <summary>
        /// Obtem ou define o fornecedor do título de registro
        /// </summary>
        public string Fornecedor { get; set; }

        /// <summary>
        /// Obtem ou define o código de barras
        /// </summary>
        public string CodigoBarras { get; set; }

        /// <summary>
        /// Obtem ou define a ocorrência código motivo
        /// </summary>
        public string OcorrenciaCodigoMotivo { get; set; }

        /// <summary>
        /// Obtem ou define a data de importação
        /// </summary>
        public DateTime DataImportacao { get; set; }

        /// <summary>
        /// Obtem ou define a data de vencimento
        /// </summary>
        public DateTime DataVencimento { get; set; }

        /// <summary>
        /// Obtem ou define a data de ocorrência
        /// </summary>
        public DateTime? DataOcorrencia { get; set; }
        
        /// <summary>
        /// Obtem ou define a data de pagamento
        /// </summary>
        public DateTime DataPagamento { get; set; }

        /// <summary>
        /// Obtem ou define o valor do título
        /// </summary>
        public decimal ValorTitulo { get; set; }

        /// <summary>
        /// Obtem ou define o valor pago
        /// </summary>
        public decimal ValorPago { get; set; }

        /// <summary>
        /// Obtem ou define o valor pago informado pelo usuário para impressão de recibo
        /// </summary>
        public decimal ValorPagoImpressao { get; set; }

        /// <summary>
        /// Obtem ou define o valor pago
        /// </summary>
        public decimal ValorPagamento { get; set; }

        /// <summary>
        /// Obtem ou define o valor de saldo
        /// </summary>
        public decimal ValorSaldo { get; set; }

        /// <summary>
        /// Obtem ou define o nome da empresa do título
        /// </summary>
        public string EmpresaTitulo { get; set; }

        /// <summary>
        /// Obtem ou define o banco do sistema
        /// </summary>
        public string BancoSistema { get; set; }

        /// <summary>
        /// Obtem ou define o banco do retorno
        /// </summary>
        public string BancoRetorno 
        {
            // Computed on every read from the bank number found in the file, not from NumeroBanco.
            get { return BancoHelper.RetornaDescricaoBancoEnumerado(NumeroBancoArquivo); }
        }
        
        /// <summary>
        /// Obtem ou define a agência do sistema
        /// </summary>
        public string AgenciaBancoSistema { get; set; }

        /// <summary>
        /// Obtem ou define a conta do sistema
        /// </summary>
        public string ContaBancoSistema { get; set; }

        /// <summary>
        /// Obtem ou define o número do banco
        /// </summary>
        public int NumeroBanco { get; set; }

        /// <summary>
        /// Obtem ou define o número de banco do arquivo
        /// </summary>
        public int NumeroBancoArquivo { get; set; }

        /// <summary>
        /// Obtem ou define o id único da leitura
        /// </summary>
        public string IDGuid { get; set; }

        /// <summary>
        /// Obtem o status do pagamento
        /// </summary>
        public string Status
        {
            // Empty unless the bill is liquidated and still has a balance: "Baixar Manual" when
            // something was paid, "Aberto" when nothing was. For example, liquidated with balance
            // 50 and paid 0 gives "Aberto"; balance 0 gives an empty status.
            get
            {
                string status = "";
                if (TituloLiquidado)
                {
                    if (ValorSaldo > 0)
                    {
                        if (ValorPago > 0)
                        {
                            status = "Baixar Manual";
                        }
                        else
                        {
                            status = "Aberto";
                        }
                    }
                }

                return status;
            }
        }

        /// <summary>
        /// Retorna se título está liquidado
        /// </summary>
        public bool TituloLiquidado
        {
            get
            {
                // Liquidated means the decoded return codes include "00"; with NumeroBanco 0 the
                // dictionary is empty, so the bill is never liquidated.
                return TiposRetornosDescricoes.ContainsKey("00");
            }
        }

        /// <summary>
        /// Obtem ou define o tipo de retorno do título do pagamento
        /// </summary>
        public string TipoRetornoDescricao
        {
            get
            {
                StringBuilder retorno = new StringBuilder();
                // Sorted by code so the text is stable; each entry takes its own line, and the
                // result ends with a line break.
                var tiposRetornoDescricao = TiposRetornosDescricoes.OrderBy(x => x.Key).ToDictionary(x => x.Key, x => x.Value);
                foreach (var kv in tiposRetornoDescricao)
                {
                    retorno.AppendLine(kv.Key + " - " + kv.Value);
                }

                return retorno.ToString();
            }
        }

        /// <summary>
        /// Obtem ou define a descrição do tipo de retorno para a primeira opção que é a prioritária
        /// </summary>
        public string TipoRetornoDescricaoPrincipal
        {
            get
            {
                string result = string.Empty;
                // Returns the first entry in the dictionary's own order, not sorted by code as in
                // TipoRetornoDescricao; an empty string when there are no entries.
                foreach (var tipoRetorno in TiposRetornosDescricoes)
                {
                    if (!string.IsNullOrEmpty(result))
                        result = result ?? "";
                    return tipoRetorno.Key + " - " + tipoRetorno.Value;
                }

                return result;
            }
        }

        /// <summary>
        /// Obtem os tipos de retorno com suas descrições
        /// </summary>
        private Dictionary<string, string> TiposRetornosDescricoes
        {
            get
            {
                // A zero bank number yields an empty dictionary, so every derived property returns
                // an empty result; otherwise the codes are decoded again on each read.
                if (NumeroBanco == 0)
                    return new Dictionary<string, string>();
                else
                    return Boleto.Pagamento.UtilPagamento.FuncoesHelper.DescricaoMovimentoRetorno(OcorrenciaCodigoMotivo, NumeroBanco);
            }
        }
    }
}
