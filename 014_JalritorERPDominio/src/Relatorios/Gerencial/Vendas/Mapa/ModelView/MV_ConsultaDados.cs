/*
 * One sales row of the map query, mapped by column name. Mapa uses the city fields for grouping,
 * Cliente for the popup lines and the company code for the map's coordinates.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Mapa.ModelView
{
    public class MV_ConsultaDados
    {
        public int CodCidadeIBGE { get; set; }
        public int CodCidades { get; set; }
        public int CodClientes { get; set; }
        public int CodEmpresas { get; set; }
        public int CodCidadesEmpresas { get; set; }
        public string Cidade { get; set; }
        public string Cliente { get; set; }
        public string Estado { get; set; }
        public string Lat { get; set; }
        public string Lng { get; set; }
        
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorTotalDescontoFinanceiro { get; set; }
        /// <summary>
        /// Net value, e.g. Valor 200 less 20 returned and 10 of discount gives 170.
        /// </summary>
        public decimal ValorLiquido
        {
            get
            {
                return (Valor - ValorDevolucao - ValorTotalDescontoFinanceiro);
            }
        }
    }
}
