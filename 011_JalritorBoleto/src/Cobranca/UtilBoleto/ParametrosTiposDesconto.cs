/*
 * Plain data carriers for the discount logic: one row of the bank discount table, the input to
 * CalculaDesconto, and its result. CalculaDesconto may zero amounts on the input object.
 */
using Jalritor.Util.UI;
namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    public class ParametrosTiposDesconto
    {
        public BancoHelper.NumeroBanco CodigoBanco { get; set; }
        public Layout Layout { get; set; }
        /// <summary>
        /// The bank-specific number stored in the table and returned as the result's code; 0 is
        /// paired with Indefinido.
        /// </summary>
        public int CodigoDesconto { get; set; }
        public TiposDesconto TipoDesconto { get; set; }

        public ParametrosTiposDesconto(BancoHelper.NumeroBanco CodigoBanco, Layout Layout, int CodigoDesconto, TiposDesconto TipoDesconto)
        {
            this.CodigoBanco = CodigoBanco;
            this.Layout = Layout;
            this.CodigoDesconto = CodigoDesconto;
            this.TipoDesconto = TipoDesconto;
        }
    }

    /// <summary>
    /// RetornaTipoDesconto can set the three specific discount amounts to zero on this object.
    /// </summary>
    public class ParametrosCalculaDesconto
    {
        public BancoHelper.NumeroBanco CodigoBanco { get; set; }
        /// <summary>
        /// Compared with the table's CodigoDesconto to pick a type when no amount-driven choice is
        /// available.
        /// </summary>
        public int CodigoDescontoBanco { get; set; }
        /// <summary>
        /// Fallback amount: for PontualidadeValor it is a percentage of ValorBoleto, and for the
        /// other types it is copied as the rate.
        /// </summary>
        public decimal DescontoBanco { get; set; }
        public decimal ValorBoleto { get; set; }
        public decimal DescontoPontualidadePercentual { get; set; }
        public decimal DescontoPontualidadeValor { get; set; }
        public decimal DescontoAntecipacao { get; set; }
        public Layout Layout { get; set; }
        public TiposDesconto TipoDescontoPadrao { get; set; }
    }

    /// <summary>
    /// Fields that do not apply to the chosen type stay at their defaults; the message stays null
    /// when nothing sets it.
    /// </summary>
    public class RetornoCalculaDesconto
    {
        public int CodigoDesconto { get; set; }
        public decimal DescontoPontualidadePercentual { get; set; }
        public decimal DescontoPontualidadeValor { get; set; }
        public decimal DescontoAntecipacao { get; set; }
        public string MensagemDesconto { get; set; }
    }
}
