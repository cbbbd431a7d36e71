/*
 * Reads the attachments of one project for a paged grid and looks up the stored file value of a
 * single attachment. The query is filtered, projected and sorted in the database, then paged
 * through Paginacao. It is then loaded into memory so each row can get its icon markup.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos {
    public class ConsultarProjetosArquivos {

        private DataBaseEntities _db;

        /// <summary>
        /// Reuses the given context so its queries share the caller's unit of work; otherwise it
        /// opens its own.
        /// </summary>
        public ConsultarProjetosArquivos(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else _db = new DataBaseEntities();
        }

        public System.Collections.Generic.List<MV_ProjetosArquivos> CarregarDados(int codProjetos, int page, int pageSize, out int totalRecords, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending) {

            var listaArquivos = _db.crm_TAB_ProjetosArquivos.Where(arq => arq.CodProjetos == codProjetos)
                .Select(arq => new MV_ProjetosArquivos() {
                    Cod = arq.Cod,
                    Descricao = arq.Descricao,
                    Arquivo = arq.Arquivo
                });

            // Only an explicit Ascending sorts ascending; the default and any other value sort
            // descending by description.
            if (direcaoOrdem == SortDirection.Ascending)
                listaArquivos = listaArquivos.OrderBy(x => x.Descricao);
            else listaArquivos = listaArquivos.OrderByDescending(x => x.Descricao);
               
            var dados = new Paginacao<MV_ProjetosArquivos>().MontaQuery(listaArquivos, page, pageSize);
            totalRecords = dados.QuantidadeRegistros;
            // Icons are set after ToList because the helper is ordinary code that runs on loaded
            // objects, not part of the database query.
            var arquivos = dados.Query.ToList();
            //Carrego os ícones dos arquivos
            foreach (var item in arquivos) {
                item.Icone = Util.UI.ArquivosHelper.RetornaIconeArquivo(item.Arquivo, "font-22");
            }

            return arquivos;
        }

        

        /// <summary>
        /// Returns the Arquivo column of the record with this code, or null when no record matches.
        /// </summary>
        public string RetornaDescricaoArquivo(int codProjetosArquivos) {
            return _db.crm_TAB_ProjetosArquivos.Where(arq => arq.Cod == codProjetosArquivos).Select(arq => arq.Arquivo).FirstOrDefault();
        }
    }
}
