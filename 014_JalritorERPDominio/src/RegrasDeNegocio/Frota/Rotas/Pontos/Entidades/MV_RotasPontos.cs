/*
 * Flat view of one route point plus its city description, filled by CarregarDados.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Entidades
{
    public class MV_RotasPontos
    {
        public int Cod { get; set; }
        public int CodRotas { get; set; }
        public int CodCidades { get; set; }
        public int Sequencia { get; set; }
        /// <summary>
        /// CarregarDados never sets this, so it stays 0.
        /// </summary>
        public int Ordem { get; set; }
        public string DescricaoCidades { get; set; }
    }
}
