// The products' internal ICMS taxation as SQL text, which the inventory (Fiscal/Inventario) joins as
// IcmsInterno.
using System.Text;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    public class AliquotasInternas
    {
        private readonly DataBaseEntities _db;

        public AliquotasInternas(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// A common table expression IcmsInterno with one row per product: the ICMS situation (the
        /// CST's last two digits, without the origin: "060" gives 60) and the rate of the product's
        /// ICMS row for the company's own state, a row of the company preferred over one serving
        /// every company. With creditoDecreto54308 the rate is the internal rate (AliquotaInterna),
        /// else the operation's (Aliquota), each falling back on the other when zero. continuarWith
        /// appends it to an open with list (", IcmsInterno as ..."); otherwise it opens one.
        /// </summary>
        public string SQLTributacaoInternaProduto(int codEmpresas, bool creditoDecreto54308, bool continuarWith)
        {
            string aliquota = creditoDecreto54308
                ? "isnull(nullif(icms.AliquotaInterna, 0), isnull(icms.Aliquota, 0))"
                : "isnull(nullif(icms.Aliquota, 0), isnull(icms.AliquotaInterna, 0))";

            StringBuilder SQL = new StringBuilder();
            SQL.AppendLine(continuarWith ? ", IcmsInterno as ( " : "; with IcmsInterno as ( ");
            SQL.AppendLine(" Select icmsProd.CodProdutos, icmsProd.CST, icmsProd.Aliquota From ( ");
            SQL.AppendLine("   Select icms.CodProdutos, ");
            SQL.AppendLine("          convert(int, right(isnull(icms.CST, ''), 2)) as CST, ");
            SQL.AppendLine("          " + aliquota + " as Aliquota, ");
            SQL.AppendLine("          row_number() over (partition by icms.CodProdutos order by isnull(icms.CodEmpresas, 0) desc, icms.Cod) as Ordem ");
            SQL.AppendLine("   From TAB_ProdutosICMS icms ");
            SQL.AppendLine("   Inner Join TAB_Empresas emp on emp.Cod = " + codEmpresas.ToString());
            SQL.AppendLine("   Inner Join TAB_Cidades cid on cid.Cod = emp.CodCidades ");
            SQL.AppendLine("   Where icms.Estado = cid.Estado ");
            SQL.AppendLine("   And isnull(icms.CodEmpresas, 0) in (0, " + codEmpresas.ToString() + ") ");
            SQL.AppendLine("   And isnumeric(right(isnull(icms.CST, ''), 2)) = 1 ");
            SQL.AppendLine(" ) icmsProd Where icmsProd.Ordem = 1 ");
            SQL.AppendLine(") ");

            return SQL.ToString();
        }
    }
}
