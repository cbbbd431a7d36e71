/*
 * Row shape for the statement-check report. ConferenciaExtratoEletronico fills one row per line of
 * the imported Getnet file, and the report binds these rows by name.
 */
using System;

namespace Jalritor.ERP.Dominio
{
    namespace Relatorios
    {
        namespace Financeiro
        {
            namespace ConciliacaoCartoes
            {
                namespace ConferenciaExtratoEletronico
                {
                    namespace ModelView
                    {
                        public class MV_ConferenciaExtratoEletronico
                        {
                            public string NSU { get; set; }
                            public int Parcela { get; set; }
                            public int TotalParcelas { get; set; }
                            public DateTime DataPagamento { get; set; }
                            /// <summary>
                            /// Nullable because an emission date may be absent, while a payment
                            /// date is always set.
                            /// </summary>
                            public DateTime? DataEmissao { get; set; }
                            public string Operacao { get; set; }
                            public decimal ValorTaxa { get; set; }
                            public decimal ValorLiquido { get; set; }
                            public decimal ValorBruto { get; set; }
                            /// <summary>
                            /// Copied unchanged from the Getnet line's PossuiRegistro.
                            /// </summary>
                            public bool PossuiRegistro { get; set; }
                        }
                    }
                }
            }
        }
    }
}
