/*
 * Carries one bank account record between the database layer and the finance code, with no
 * behaviour of its own. It holds the bank number and description, the assignor's tax ID and name,
 * agency and account with their check digits kept in separate fields, and the payment file
 * sequence and instruction code. It also holds a payment intermediary's settings and counters,
 * flags for boleto emission, cash-closing control, movement and PIX, and the owning company code.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades
{
    public class MV_Banco
    {
        public int Cod { get; set; }

        public int NumeroBanco { get; set; }

        public string Descricao { get; set; }

        public string CNPJCedente { get; set; }

        public string ConvenioPagamento { get; set; }

        public string DescricaoCedente { get; set; }

        public string Agencia { get; set; }

        public string DigitoAgencia { get; set; }

        public string Conta { get; set; }

        public string DigitoConta { get; set; }

        public string CodigoInstrucaoMovimentoPagamento { get; set; }

        public int SequenciaArquivoPagamento { get; set; }

        public TipoDeIntermediadorPagamento IntermediadorPagamento { get; set; }

        public string IntermediadorPagamentoCaixaPostal { get; set; }

        public string IntermediadorPagamentoSenha { get; set; }

        public string IntermediadorPagamentoUrl { get; set; }

        public string IntermediadorPagamentoUsuario { get; set; }

        public int IntermediadorPagamentoSequencialCobranca { get; set; }

        public int IntermediadorPagamentoSequencialPagamentos { get; set; }

        public string IntermediadorContaCedenteNomenclatura { get; set; }

        public int IntermediadorNumeroBancoNomenclatura { get; set; }

        public bool EmiteBoleto { get; set; }

        public bool ControlarFechamentoCaixa { get; set; }

        public bool EmissaoBoletos { get; set; }

        public bool RealizaMovimentacao { get; set; }

        public int CodEmpresas { get; set; }

        public int IntermediadorPagamentoIDContaBancaria { get; set; }

        public bool UtilizarPIX { get; set; }

        /// <summary>
        /// Nullable, so a bank with no communication type chosen holds null rather than the enum's
        /// first value.
        /// </summary>
        public TipoComunicacao? TipoComunicacao { get; set; }
    }
}
