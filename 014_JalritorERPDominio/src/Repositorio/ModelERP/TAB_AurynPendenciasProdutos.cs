/*
 * Data class for a product line that belongs to one TAB_AurynPendencias record through
 * CodAurynPendencias and the virtual navigation property. Each part (product, model, size, capa,
 * estojo, paper type and subtype) is a nullable id beside a description string, so a line can
 * leave any of them unset.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_AurynPendenciasProdutos
    {
        public TAB_AurynPendenciasProdutos()
        {
        }

        public int Cod { get; set; }
        public int CodAurynPendencias { get; set; }
        public int? IdProduto { get; set; }
        public string DescricaoProduto { get; set; }
        public int? IdModelo { get; set; }
        public string DescricaoModelo { get; set; }
        public int? IdTamanho { get; set; }
        public string DescricaoTamanho { get; set; }
        public int? IdCapa { get; set; }
        public string DescricaoCapa { get; set; }
        public int? IdEstojo { get; set; }
        public string DescricaoEstojo { get; set; }
        /// <summary>
        /// Quantidade and Valor are non-nullable, so they default to 0 when not assigned.
        /// </summary>
        public int Quantidade { get; set; }
        public decimal Valor { get; set; }
        public string LogSincronizacao { get; set; }
        public int? CodIntegracaoTipoPapel { get; set; }
        public string DescricaoTipoPapel { get; set; }
        public int? CodIntegracaoSubtipoPapel { get; set; }
        public string DescricaoSubtipoPapel { get; set; }
        /// <summary>
        /// TemBorda is a nullable bool, so null is kept apart from false.
        /// </summary>
        public bool? TemBorda { get; set; }
        public virtual TAB_AurynPendencias TAB_AurynPendencias { get; set; }
    }
}
