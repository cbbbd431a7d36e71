/*
 * Lists the attachments of one library content item, sorted by description and paged, and adds
 * icon markup for each file. It also looks up the stored file name of a single attachment. The
 * projection into MV_Anexos runs inside the query, so only Cod, Descricao and Arquivo are read;
 * Icone is filled in memory afterwards.
 */
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Anexos
{
    public class ConsultarAnexos
    {
        private DataBaseEntities db;

        public ConsultarAnexos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Sorting is always by Descricao; direcaoOrdem picks the direction and defaults to
        /// descending.
        /// </summary>
        public List<Entidades.MV_Anexos> CarregarDados(Int32 codBibliotecaConteudo, Int32 page, Int32 pageSize, out Int32 totalRecords, String ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = db.crm_TAB_BibliotecaConteudoAnexos.Where(a => a.CodBibliotecaConteudo == codBibliotecaConteudo).Select(a => new Entidades.MV_Anexos()
            {
                Cod = a.Cod,
                Descricao = a.Descricao,
                Arquivo = a.Arquivo
            });
            // Ordering is applied before paging, so each page is a slice of the same sorted
            // sequence.
            if (direcaoOrdem == SortDirection.Ascending)
                query = query.OrderBy(x => x.Descricao);
            else
                query = query.OrderByDescending(x => x.Descricao);

            //se necessário aplicar paginação
            var pageAux = new Paginacao<Entidades.MV_Anexos>().MontaQuery(query, page, pageSize);

            var listaRetorno = pageAux.Query.ToList();
            // totalRecords comes from the pager's count of all matches, not from the length of the
            // returned page.
            totalRecords = pageAux.QuantidadeRegistros;

            foreach (var item in listaRetorno)
            {
                // Done after ToList because the icon comes from a .NET helper call on the file
                // name, which the query cannot run.
                item.Icone = ArquivosHelper.RetornaIconeArquivo(item.Arquivo, "font-22");
            }

            return listaRetorno;
        }

        public String RetornaDescricaoArquivo(Int32 codContratosArquivos)
        {
            // Returns null when no attachment has that code.
            return db.crm_TAB_BibliotecaConteudoAnexos.Where(arq => arq.Cod == codContratosArquivos).Select(arq => arq.Arquivo).FirstOrDefault();
        }
    }
}
