/*
 * Lists and locates the files attached to CRM activities. CarregarDados reads the file rows and
 * keeps those of one activity or, when no activity code is given, those of one user. It then sorts
 * them by Descricao and adds an icon to each. RetornaNomeArquivo reads one stored name, and
 * RetornaCaminhoArquivo picks the folder using the same activity-or-user rule. A null context
 * makes the class open its own DataBaseEntities.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos
{
    public class ConsultarArquivosAtividades
    {
        private DataBaseEntities _db { get; set; }

        public ConsultarArquivosAtividades(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public List<MV_ArquivosAtividades> CarregarDados(int codUsuarios, int codAtividades)
        {
            // Null CodUsuarios and CodAtividades become 0, so a row without an activity can never
            // match a positive codAtividades.
            var Result = (from arquivo in _db.crm_TAB_AtividadesArquivos
                          select new MV_ArquivosAtividades
                          {
                              Cod = arquivo.Cod,
                              CodUsuarios = arquivo.CodUsuarios ?? 0,
                              CodAtividades = arquivo.CodAtividades ?? 0,
                              Descricao = arquivo.Descricao
                          });

            var filtros = PredicateBuilder.True<MV_ArquivosAtividades>();
            // For example, codAtividades 15 keeps the rows of activity 15 whatever their user,
            // while codAtividades 0 with codUsuarios 7 keeps the rows whose CodUsuarios is 7.
            filtros = codAtividades > 0 ? (filtros.And(x => x.CodAtividades == codAtividades)) 
                                        : (filtros.And(x => x.CodUsuarios == codUsuarios));
            var retorno = Result.AsExpandable().Where(filtros).OrderBy(x => x.Descricao).ToList();

            // The icon is set on the loaded objects after ToList, not inside the query.
            foreach (var item in retorno)
            {
                item.Icone = ArquivosHelper.RetornaIconeArquivo(item.Descricao, "font-18");
            }

            return retorno;
        }

        public string RetornaNomeArquivo(int codAtividades)
        {
            // Matches the parameter against the file row's own Cod and returns null when no row
            // has it.
            return (from arq in _db.crm_TAB_AtividadesArquivos
                    where arq.Cod == codAtividades
                    select arq.NomeArquivo).FirstOrDefault();
        }

        public string RetornaCaminhoArquivo(int codUsuarios, int codAtividades)
        {
            PathCliente caminhoCliente = new PathCliente(_db.SessionUser.CodigoCliente);

            return (codAtividades > 0) ? caminhoCliente.CRMAtividadesArquivos(codAtividades) : caminhoCliente.CRMAtividadesArquivosTemp(codUsuarios);
        }
    }
}
