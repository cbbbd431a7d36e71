/*
 * Builds a deferred query for one pesticide product code that yields its emergency sheet file,
 * upload date and the linked user's description; the database is hit only when the caller
 * enumerates it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos
{
    public class ConsultarProdutoAgrotoxico
    {
        private DataBaseEntities _db;

        public ConsultarProdutoAgrotoxico(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProdutoAgrotoxico> CarregarDadosFichaEmergencia(int cod)
        {
            var consultaDados = from prodA in _db.TAB_ProdutosAgrotoxicos
                                join usu in _db.TAB_Usuarios on prodA.CodUsuarios equals (int?)usu.Cod
                                where prodA.Cod == cod
                                select new MV_ProdutoAgrotoxico()
                                {
                                    Cod = prodA.Cod,
                                    DataArquivo = prodA.DataArquivoFichaEmergencia ?? System.DateTime.MinValue,
                                    UsuarioArquivo = usu.Descricao,
                                    Arquivo = prodA.ArquivoFichaEmergencia
                                };
            consultaDados = consultaDados.OrderBy(x => x.Cod);
            return consultaDados;
        }
    }
}
