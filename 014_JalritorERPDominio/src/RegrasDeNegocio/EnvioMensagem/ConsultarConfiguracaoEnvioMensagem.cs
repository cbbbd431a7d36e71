/*
 * Lists message-sending configurations with the name of their company. Only configurations for
 * companies returned by Permissao.Empresas, plus those with no company, are kept. The permission
 * filter and the sort are added to one deferred query, which the caller enumerates.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem
{
    public class ConsultarConfiguracaoEnvioMensagem
    {
        private DataBaseEntities db;
        public ConsultarConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        public IQueryable<MV_ConsultaConfiguracaoEnvioMensagem> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = from conf in db.TAB_ConfiguradorEnvioMensagem
                        from emp in db.TAB_Empresas.Where(x => x.Cod == conf.CodEmpresas).DefaultIfEmpty()
                        select new MV_ConsultaConfiguracaoEnvioMensagem()
                        {
                            Cod = conf.Cod,
                            Empresa = emp.Descricao,
                            CodEmpresa = (int?)emp.Cod ?? 0,
                            Provedor = conf.TipoProvedor
                        };

            var predicate = PredicateBuilder.True<MV_ConsultaConfiguracaoEnvioMensagem>();

            var queryEmpresaUsuario = new Permissao(db).Empresas();
            predicate = predicate.And(x => queryEmpresaUsuario.Contains(x.CodEmpresa) || x.CodEmpresa == 0);
            // AsExpandable lets LinqKit expand the composed predicate so the provider can
            // translate it to SQL.
            query = query.AsExpandable().Where(predicate);

            // Only "Empresa" uses direcaoOrdem; any other ordem sorts by Cod, highest first.
            switch (ordem)
            {
                case "Empresa":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.Empresa);
                        break;
                    }
                    query = query.OrderByDescending(x => x.Empresa);
                    break;
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
