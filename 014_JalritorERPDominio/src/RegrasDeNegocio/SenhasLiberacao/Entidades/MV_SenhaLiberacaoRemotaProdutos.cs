/*
 * Describes one product line of a remote release message; apart from Cod, every value, including
 * quantities and prices, is kept as a string rather than a number.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades
{
    public class MV_SenhaLiberacaoRemotaProdutos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Quantidade { get; set; }
        public string ValorUnitario { get; set; }
        public string PrecoMinimo { get; set; }
        public string ValorBonus { get; set; }
        public string PrecoMaximo { get; set; }
        public string TabelaPreco { get; set; }
        public string ValorTabela { get; set; }
        public string Diferenca { get; set; }
    }
}
