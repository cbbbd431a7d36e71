namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosArquivos.Entidades
{
    /// <summary>
    /// ModelView da Repositorio.ModelERP.TAB_FinanceiroTitulosArquivos para carregamento de dados.
    /// </summary>
    public class MV_TitulosArquivosConsulta
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string Arquivo { get; set; }

        /// <summary>
        /// Not a column. CarregarDados fills it from Arquivo after the query runs.
        /// </summary>
        public string Icone { get; set; }
    }
}
