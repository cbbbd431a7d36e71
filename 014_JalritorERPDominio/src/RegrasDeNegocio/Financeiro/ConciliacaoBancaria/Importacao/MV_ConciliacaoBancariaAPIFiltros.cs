namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoBancaria.Importacao
{
    /// <summary>
    /// What ImportarAPI needs to fetch a statement: the period, the bank account and the company
    /// whose certificate signs the request.
    /// </summary>
    public class MV_ConciliacaoBancariaAPIFiltros
    {
        public string DataInicial { get; set; }
        public string DataFinal { get; set; }
        public int CodBancos { get; set; }
        public int CodEmpresas { get; set; }
    }
}
