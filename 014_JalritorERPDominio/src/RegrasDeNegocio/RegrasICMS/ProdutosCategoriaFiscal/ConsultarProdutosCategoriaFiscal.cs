/*
 * Lists the fiscal categories linked to one ICMS rule, joining the link table with the category
 * table for each description.
 */
using System.Configuration.Internal;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal
{
    public class ConsultarProdutosCategoriaFiscal
    {
        private DataBaseEntities _db;

        public ConsultarProdutosCategoriaFiscal(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProdutosCategoriaFiscal> CarregarDadosProdutosCategoriaFiscal(int codRegrasICMS)
        {
            // The inner join drops any link whose CodProdutosCategoriaFiscal has no matching
            // category row; results are ordered by link Cod and deferred until enumeration.
            var query =
                from rpcf in _db.TAB_RegrasICMSProdutosCategoriaFiscal
                join pcf in _db.TAB_ProdutosCategoriaFiscal on rpcf.CodProdutosCategoriaFiscal equals pcf.Cod
                where rpcf.CodRegrasICMS == codRegrasICMS
                orderby rpcf.Cod
                select new MV_ProdutosCategoriaFiscal
                {
                    // Cod is the link's own key, the value ExcluirProdutosCategoriaFiscal.Excluir
                    // expects, while CodProdutosCategoriaFiscal is the category key.
                    Cod = rpcf.Cod,
                    CodProdutosCategoriaFiscal = pcf.Cod,
                    Descricao = pcf.Descricao,
                };

            return query;
        }
    }
}
