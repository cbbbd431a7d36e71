/*
 * Carries one card transaction for reconciliation: extract and conciliation status, operation
 * type, ids, company CNPJ, installment, amounts, dates and bank data.
 */
using Jalritor.Util;
using Jalritor.Util.API.Entidades;
using System;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    public sealed class TransacoesRetorno
    {
        public TransacoesRetorno()
        {
        }

        public int ConciliadorasCartoesExtratos { get; set; }
        public bool ConciliacaoRealizada { get; set; }

        public TipoOperacao TipoOperacao { get; set; }

        public string IdTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public string CNPJEmpresa { get; set; }

        private byte _Parcela;
        public byte Parcela 
        { 
            get { 
                // A stored 0, including the unset default, reads as 1, so a single-payment sale
                // shows installment 1 of 1; only the getter maps it, and the field itself still
                // holds 0.
                if (_Parcela == 0) { return 1; } else { return _Parcela; }
            }
            set { _Parcela = value; }
        }

        private byte _TotalParcelas;

        public byte TotalParcelas {
            get { 

                // Same mapping as Parcela: 0 reads as 1.
                if (_TotalParcelas == 0) { return 1; } else { return _TotalParcelas; }
            }
            set { _TotalParcelas = value; }
        }

        public decimal ValorBruto { get; set; }
        /// <summary>
        /// Nullable so a missing fee stays distinct from a zero fee.
        /// </summary>
        public decimal? ValorTaxa { get; set; }
        public decimal ValorLiquido { get; set; }
        public decimal? ValorAntecipacao { get; set; }

        public DateTime DataVenda { get; set; }
        /// <summary>
        /// Nullable, unlike DataVenda, so the payment date may be absent.
        /// </summary>
        public DateTime? DataPagamento { get; set; }

        public string Banco { get; set; }
        public string Agencia { get; set; }
        public string Conta { get; set; }
    }
}
