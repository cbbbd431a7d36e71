/*
 * Lists the TAB_EcommerceDestaques rows of one e-commerce code, projected into
 * MV_EcommerceDestaques and sorted as the caller asks, using the database context held in _db.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques
{
    public class ConsultaEcommerceDestaques
    {
        public DataBaseEntities _db;

        public ConsultaEcommerceDestaques(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public List<MV_EcommerceDestaques> CarregaDados(int codEcommerce, string Ordem, SortDirection OrdemDirecao)
        {
            var dados = _db.TAB_EcommerceDestaques.Where(ed => ed.CodEcommerce == codEcommerce)
            .Select(ed => new MV_EcommerceDestaques
            {
                Cod = ed.Cod,
                Descricao = ed.Descricao,
                CodEcommerce = ed.CodEcommerce
            });

            // Only "Descricao" uses OrdemDirecao, and any value other than Descending sorts
            // ascending. Every other Ordem, null and empty included, sorts by Cod descending, so
            // "Cod" with Ascending still puts the highest Cod first.
            switch (Ordem)
            {
                case "Descricao":
                    if (OrdemDirecao == SortDirection.Descending)
                        dados = dados.OrderByDescending(x => x.Descricao);
                    else
                        dados = dados.OrderBy(x => x.Descricao);
                    break;
                default:
                    dados = dados.OrderByDescending(x => x.Cod);
                    break;
            }

            // ToList runs the query at this point, so the caller receives materialised objects.
            return dados.ToList();
        }
        
    }
}
