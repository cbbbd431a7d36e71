/*
 * Carries a bank's collection settings for boletos: layout, discount code, percentage and default
 * type, interest code and daily interest, fine, bank fee, protest flag, wallet, remittance file
 * sequence and intermediary naming values.
 */
using Jalritor.Boleto;
using Jalritor.Boleto.Cobranca;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades
{
    public class MV_DadosBanco
    {
        /// <summary>
        /// Defaults to the Sicredi layout when nothing else is assigned.
        /// </summary>
        public Layout Layout { get; set; } = Layout.Sicredi;

        public int CodigoDesconto { get; set; }

        public decimal PercentualDesconto { get; set; }

        public Jalritor.Boleto.Cobranca.UtilBoleto.TiposDesconto TipoDescontoPadrao { get; set; }

        public int CodigoJuros { get; set; }

        public decimal ValorJurosMoraDia { get; set; }

        public decimal Multa { get; set; }

        public decimal TaxaBanco { get; set; }

        public bool EmissaoProtesto { get; set; }

        public int PadraoJuros { get; set; }

        public string Carteira { get; set; }

        public int SequenciaArquivo { get; set; }

        public string IntermediadorContaCedenteNomenclatura { get; set; }

        public int IntermediadorNumeroBancoNomenclatura { get; set; }
    }
}
