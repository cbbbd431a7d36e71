/*
 * Carries the result of creating a Pix charge as plain properties; Falha is a non-nullable bool,
 * so it reads false unless a caller sets it.
 */
using System;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class CobrancaPixRetorno
    {
        public string Txid { get; set; }

        public decimal Valor { get; set; }

        public string ChavePix { get; set; }

        public string TextoImagemQRCode { get; set; }

        public string PixCopiaCola { get; set; }

        public Int32 TempoValidadePix { get; set; }

        public string DadosRequisicaoAPI { get; set; }

        public bool Falha { get; set; }
    }
}
