/*
 * Stores the DataBaseEntities context given to its constructor in a private field and declares no
 * methods.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais
{
    public class ConsultaProdutos
    {
        private DataBaseEntities _db;

        public ConsultaProdutos(DataBaseEntities db)
        {
            _db = db;
        }
    }
}
