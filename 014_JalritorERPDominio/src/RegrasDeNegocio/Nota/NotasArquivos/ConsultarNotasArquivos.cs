/*
 * Serves the grid of files attached to notes. CarregarDados joins each file with its uploading
 * user, filters by the requested origin, sorts, and hands the query to Paginacao for the page and
 * the total count. Only the rows Paginacao returns are read into memory, and there each row gets
 * an icon built from its stored file name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos.Entidades;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos
{
    public class ConsultarNotasArquivos
    {
        DataBaseEntities _db;

        /// <summary>
        /// Reuses a context passed by the caller, otherwise opens its own.
        /// </summary>
        public ConsultarNotasArquivos(DataBaseEntities db = null) {

            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_NotasArquivosConsulta> CarregarDados(int codNotas, OrigemArquivosNotas origemArquivosNotas, int page, int pageSize, out int totalRecords, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // This is an inner join, so a file whose user row is missing never shows up.
            IQueryable<MV_NotasArquivosConsulta> query =
                from arq in _db.TAB_NotasArquivos
                join usu in _db.TAB_Usuarios on arq.CodUsuarios equals usu.Cod
                select new MV_NotasArquivosConsulta
                {
                    Cod = arq.Cod,
                    Descricao = arq.Descricao,
                    Arquivo = arq.Arquivo,
                    Usuario = usu.Descricao,
                    Data = arq.Data,
                    CodUsuario = usu.Cod,
                    CodNota = arq.CodNotas,
                    Origem = arq.Origem
                };


            //Pesquisa deve ser por codusuario, para carregar as anexações de todas as entradas que o mesmo fizer
            //Não precisa do join so arquivo com nota pois o cod ja foi gerado anteriormente
            Expression<Func<MV_NotasArquivosConsulta, bool>> predicate = PredicateBuilder.True<MV_NotasArquivosConsulta>();

            // EntradaFornecedor keeps the session user's files not yet tied to a note.
            // CanhotosDuplicatas keeps the note's files of that origin only, and NotasDetalhes
            // keeps all of the note's files. Any other origin leaves the predicate true, so
            // nothing is filtered.
            if (origemArquivosNotas == OrigemArquivosNotas.EntradaFornecedor)
                predicate = predicate.And(x => x.CodUsuario == _db.SessionUser.Cod && x.CodNota == null);
            else if (origemArquivosNotas == OrigemArquivosNotas.CanhotosDuplicatas)
                predicate = predicate.And(x => x.CodNota == codNotas && x.Origem == OrigemArquivosNotas.CanhotosDuplicatas);
            else if (origemArquivosNotas == OrigemArquivosNotas.NotasDetalhes)
                predicate = predicate.And(x => x.CodNota == codNotas);

            // An empty or unknown sort name falls to the default, which sorts by Descricao
            // descending whatever direcaoOrdem says.
            switch (ordem)
            {
                case "Descricao":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Descricao) : query.OrderByDescending(x => x.Descricao);
                    break;
                case "Usuario":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Usuario) : query.OrderByDescending(x => x.Usuario);
                    break;
                case "Data":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Data) : query.OrderByDescending(x => x.Data);
                    break;
                default:
                    query = query.OrderByDescending(x => x.Descricao);
                    break;
            }

            // AsExpandable lets LinqKit expand the composed predicate before the provider
            // translates it.
            query = query.AsExpandable().Where(predicate);

            Paginacao<MV_NotasArquivosConsulta>.Dados responseDados = new Paginacao<MV_NotasArquivosConsulta>().MontaQuery(query, page: page, pageSize: pageSize);

            List<MV_NotasArquivosConsulta> list = responseDados.Query.ToList();
            totalRecords = responseDados.QuantidadeRegistros;

            // Runs after ToList, so the icon helper works in memory on the returned rows only.
            foreach (MV_NotasArquivosConsulta item in list)
            {
                item.Icone = ArquivosHelper.RetornaIconeArquivo(item.Arquivo, "font-22");
            }

            return list;
        }

        /// <summary>
        /// Returns the stored file name (Arquivo), not Descricao, or null when no record has this
        /// key.
        /// </summary>
        public string RetornaDescricaoArquivo(int codNotasArquivos) {

            return _db.TAB_NotasArquivos.Where(arq => arq.Cod == codNotasArquivos)
                .Select(arq => arq.Arquivo).FirstOrDefault();
        }
    }
}
