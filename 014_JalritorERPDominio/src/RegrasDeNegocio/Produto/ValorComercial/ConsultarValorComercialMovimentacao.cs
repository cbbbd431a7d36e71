using Jalritor.ERP.Dominio.Repositorio;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial
{
    /// <summary>
    /// Has no query of its own. A null argument makes it create a private context instead of
    /// sharing the caller's.
    /// </summary>
    public class ConsultarValorComercialMovimentacao
    {
        /// <summary>
        /// Variável local para armazenar a conexão com o banco de dados.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// O construtor.
        /// </summary>
        /// <param name="db">A conexão com o banco de dados.</param>
        public ConsultarValorComercialMovimentacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
