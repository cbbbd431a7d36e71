using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Configurador.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Configurador
{
    /// <summary>
    /// Reads the pre-sale configurator of a company (TAB_PreVendaConfiguradorPrecos).
    /// </summary>
    public class ConsultaConfigurador
    {
        private DataBaseEntities _db;

        public ConsultaConfigurador(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The price tables a pre-sale of the company may use for the customer. When price-table
        /// assignment rules apply to the customer, their tables are offered; otherwise the
        /// company's configured tables 1 to 7, in slot order, less the inactive ones and those the
        /// user may not use. With mostraCustos, and a user who may see costs, the cost entries
        /// follow them, as in the price-table lists of the screens.
        /// </summary>
        public MV_PreVendaConfigurador CarregaraTabelaPrecos(int codEmpresa, int codCliente, bool mostraCustos)
        {
            var configurador = _db.TAB_PreVendaConfiguradorPrecos.AsNoTracking().FirstOrDefault(c => c.CodEmpresas == codEmpresa);
            if (configurador == null)
                throw new RegraDeNegocioException(string.Format("Configurador de preços da pré-venda não cadastrado para a empresa {0}.", codEmpresa));

            var retorno = new MV_PreVendaConfigurador
            {
                CodTabelaPrecoMinimo = configurador.CodTabelaPrecoMinimo ?? 0,
                CodTabelaPrecoInclusaoAutomaticaProdutos = configurador.CodTabelaPrecoInclusaoAutomaticaProdutos
            };

            var tabelas = TabelasRegrasCliente(codEmpresa, codCliente);
            if (tabelas.Count == 0)
            {
                var codConfigurados = new[] { configurador.CodTabelaPreco1, configurador.CodTabelaPreco2, configurador.CodTabelaPreco3, configurador.CodTabelaPreco4,
                                              configurador.CodTabelaPreco5, configurador.CodTabelaPreco6, configurador.CodTabelaPreco7 }
                    .Where(c => c > 0).Select(c => c.Value).Distinct().ToList();
                var permitidas = new Permissao(_db).QueryTabelaPreco();
                var descricoes = _db.TAB_ProdutosPrecosTipos
                    .Where(ppt => codConfigurados.Contains(ppt.Cod) && permitidas.Contains(ppt.Cod))
                    .Select(ppt => new TabelaPreco { CodProdutosPrecosTipos = ppt.Cod, Descricao = ppt.Descricao })
                    .ToList();
                tabelas = codConfigurados.SelectMany(c => descricoes.Where(d => d.CodProdutosPrecosTipos == c).Take(1)).ToList();
            }

            foreach (var tabela in tabelas)
                retorno.CodTabelasPrecosTipos.Add(tabela.CodProdutosPrecosTipos, tabela.Descricao);

            if (mostraCustos && ConversorHelper.Bool(_db.UsuarioPermissoes?.MostraCusto))
            {
                retorno.CodTabelasPrecosTipos[99] = "[Custo]";
                retorno.CodTabelasPrecosTipos[98] = "[Custo Médio]";
            }

            return retorno;
        }

        /// <summary>
        /// The tables of the assignment rules that apply to the customer (none without a customer).
        /// </summary>
        private List<TabelaPreco> TabelasRegrasCliente(int codEmpresa, int codCliente)
        {
            if (codCliente <= 0)
                return new List<TabelaPreco>();

            var cliente = _db.TAB_Clientes.Include(c => c.TAB_Cidades).FirstOrDefault(c => c.Cod == codCliente);
            if (cliente == null)
                throw new RegraDeNegocioException(string.Format("Cliente {0} não encontrado.", codCliente));

            var sql = new PesquisarRegrasAtribuicaoTabelasPrecos(_db).RetornaSqlRegras(0, false, codEmpresa, cliente);
            return _db.Database.SqlQuery<TabelaPreco>(sql).ToList()
                .GroupBy(t => t.CodProdutosPrecosTipos).Select(g => g.First())
                .OrderBy(t => t.CodProdutosPrecosTipos).ToList();
        }

        private class TabelaPreco
        {
            public int CodProdutosPrecosTipos { get; set; }
            public string Descricao { get; set; }
        }
    }
}
