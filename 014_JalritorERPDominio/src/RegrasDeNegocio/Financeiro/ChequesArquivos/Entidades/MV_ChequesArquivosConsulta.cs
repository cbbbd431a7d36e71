namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ChequesArquivos.Entidades
{
    /// <summary>
    /// ModelView da Repositorio.ModelERP.TAB_ChequesArquivos para carregamento de dados.
    /// </summary>
    public class MV_ChequesArquivosConsulta
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string Arquivo { get; set; }

        /// <summary>
        /// Not a column. CarregarDados fills it after the query.
        /// </summary>
        public string Icone { get; set; }
    }
}
