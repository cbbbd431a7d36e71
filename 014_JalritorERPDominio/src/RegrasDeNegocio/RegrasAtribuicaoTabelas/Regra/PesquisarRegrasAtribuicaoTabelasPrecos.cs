using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra
{
    /// <summary>
    /// Classe que efetua a consulta de regras de atribuição para tabelas de preços
    /// </summary>
    public class PesquisarRegrasAtribuicaoTabelasPrecos
    {

        DataBaseEntities _db;

        /// <summary>
        /// Classe que efetua a consulta de regras de atribuição para tabelas de preços
        /// </summary>
        /// <param name="db">Conexão a ser utilizada (Não obrigatória)</param>
        public PesquisarRegrasAtribuicaoTabelasPrecos(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }

        /// <summary>
        /// Método responsável por consultar as regras de atribuição para tabelas de preços informem o código informado
        /// </summary>
        /// <param name="cod">Cod da Regras de Atribuições de Tabelas de Preços desejada"</param>
        /// <returns></returns>
        public TAB_RegrasAtribuicaoTabelasPreco Pesquisar(int cod, int codTabelaPreco = 0)
        {
            // A missing rule throws rather than returning null.
            TAB_RegrasAtribuicaoTabelasPreco regrasAtribuicaoTabelasPrecos = _db.TAB_RegrasAtribuicaoTabelasPreco.Find(cod);
            if (regrasAtribuicaoTabelasPrecos == null)
                throw new RegraDeNegocioException("Regra de Tabelas de Preço não encontrada.");

            return regrasAtribuicaoTabelasPrecos;
        }

        /// <summary>
        /// Retorna o Sql das regras de atribuições aplicáveis ao cliente informado 
        /// </summary>
        /// <param name="cliente">Cliente desejado</param>
        /// <returns></returns>
        public string RetornaSqlRegras(int codTabelaPreco, bool consultaModalRegras = false, int codEmpresa = 0, TAB_Clientes cliente = null)
        {
            // Builds SQL listing the price tables that apply to the customer, leaving out those
            // linked to the active user or to any of the user's groups.
            StringBuilder sql = new StringBuilder();

            // DISTINCT is needed because each LEFT JOIN below repeats the rule once per criterion
            // row.
            sql.AppendLine(@" SELECT DISTINCT ");

            // The modal variant returns the rule Cod and description instead of the price-table
            // code. The price-table description is selected in both variants.
            if (consultaModalRegras)
            {
                sql.AppendLine("  regras.Cod as Cod ");
                sql.AppendLine(" , regras.Descricao as DescricaoRegra ");
            }
            else
            {
                sql.AppendLine(@" rPrecos.CodProdutosPrecosTipos ");
            }

            sql.AppendLine(@", ppt.Descricao ");
            sql.AppendLine(@" FROM TAB_RegrasAtribuicaoTabelasPreco regras ");
            // When a LEFT JOIN finds no row, the rule has no criteria of that kind. The IS NULL
            // tests below treat that as matching any customer.
            sql.AppendLine(@" LEFT JOIN TAB_RegrasAtribuicaoTabelasPrecoClientes AS rclientes ON rclientes.CodRegrasAtribuicaoTabelasPreco = regras.Cod ");
            sql.AppendLine(@" LEFT JOIN TAB_RegrasAtribuicaoTabelasPrecoUF AS rUF ON rUF.CodRegrasAtribuicaoTabelasPreco = regras.Cod ");
            sql.AppendLine(@" LEFT JOIN TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente rCat on rCat.CodRegrasAtribuicaoTabelasPreco = regras.Cod ");
            sql.AppendLine(@" LEFT JOIN TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal rAtv on rAtv.CodRegrasAtribuicaoTabelasPreco = regras.Cod ");
            sql.AppendLine(@" LEFT JOIN TAB_RegrasAtribuicaoTabelasPrecoSituacao rSit on rSit.CodRegrasAtribuicaoTabelasPreco = regras.Cod ");
            sql.AppendLine(@" LEFT JOIN TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos rPrecos on rPrecos.CodRegrasAtribuicaoTabelasPreco = regras.Cod ");

            // This INNER JOIN drops rules that have no price-table row.
            sql.AppendLine(@" INNER JOIN TAB_ProdutosPrecosTipos ppt ON ppt.Cod = rPrecos.CodProdutosPrecosTipos");
            sql.AppendLine(@" LEFT JOIN TAB_ProdutosPrecosTiposEmpresas ppte on ppte.CodProdutosPrecosTipos  = ppt.Cod ");

            // A rule that lists this customer matches on that alone. The other customer criteria
            // sit inside the second parenthesized group, while the user exclusion and the company
            // and table filters apply to both.
            sql.AppendLine(string.Format(@" WHERE ((rclientes.CodClientes = {0}) OR ", cliente.Cod));

            sql.AppendLine(@" ( ");
            sql.AppendLine(@"   (rUF.Estado IS NULL OR rUF.Estado = '" + cliente.TAB_Cidades.Estado?.Replace("'", "''") + "') AND ");
            // Rules with TipoPessoa -1 or 2 match any customer's person type.
            sql.AppendLine(string.Format(@"   (regras.TipoPessoa = -1 OR regras.TipoPessoa = {0} OR regras.TipoPessoa = 2) AND ", cliente.TipoPessoa.Int()));
            sql.AppendLine(string.Format(@"   (rCat.CodClientesCategoria IS NULL OR rCat.CodClientesCategoria = {0}) AND ", cliente.CodClientesCategoria.Int()));
            sql.AppendLine(string.Format(@"   (rAtv.CodClientesAtividadeFiscal IS NULL OR rAtv.CodClientesAtividadeFiscal = {0}) AND", cliente.CodClientesAtividadeFiscal.Int()));
            sql.AppendLine(string.Format(@"   (rSit.CodClientesSituacao IS NULL OR rSit.CodClientesSituacao = {0}))) ", cliente.CodClientesSituacao.Int()));
            sql.AppendLine(@" AND (ppt.Cod not in (Select up.CodProdutosPrecosTipos ");
            sql.AppendLine(@"                     From TAB_UsuariosProdutosPrecosTipos up ");
            sql.AppendLine(@"                     Left Outer Join TAB_UsuariosGruposUsuarios ug on ug.CodUsuariosGrupos = up.CodUsuariosGrupos ");
            sql.AppendLine(string.Format(@"                     Where (up.CodUsuarios =  {0}  Or ", _db.UsuarioAtivo.Cod));
            sql.AppendLine(string.Format(@"                            ug.CodUsuarios=  {0} )) ", _db.UsuarioAtivo.Cod));

            // A price table with no company row, or with company 0, is allowed for every company.
            // A codEmpresa of zero or less skips this filter.
            if (codEmpresa > 0)
                sql.AppendLine(string.Format(" And (isnull(ppte.codEmpresas, 0) = 0 or isnull(ppte.codEmpresas, 0) in ({0} ))", codEmpresa));

            if (codTabelaPreco > 0)
                sql.AppendLine(string.Format(@" And rPrecos.CodProdutosPrecosTipos = {0} ", codTabelaPreco));

            sql.AppendLine(@")");

            return sql.ToString();
        }

    }

}
