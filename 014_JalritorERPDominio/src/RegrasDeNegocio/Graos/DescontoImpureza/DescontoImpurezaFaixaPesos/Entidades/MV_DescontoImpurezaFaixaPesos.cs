/*
 * Plain data holder for one weight range of an impurity discount; a positive Cod means an existing
 * row to update, otherwise a new one.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos.Entidades
{
    public sealed class MV_DescontoImpurezaFaixaPesos
    {
        public int Cod { get; set; }
        public decimal PesoInicial { get; set; }
        public decimal PesoFinal { get; set; }
        public decimal PercentualDesconto { get; set; }
        public int CodDescontoImpureza { get; set; }
    }
}
