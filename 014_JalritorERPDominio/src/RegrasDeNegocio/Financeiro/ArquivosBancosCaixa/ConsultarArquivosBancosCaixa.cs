/*
 * Reads TAB_FinanceiroBancosCaixaArquivos rows for a CodFinanceiroBancosCaixa, or for a
 * CodUsuarios when no positive code is given. It returns them as one page sorted by Descricao,
 * with an icon string added to each row. A second method fetches one row's stored Arquivo by Cod,
 * and both read through the _db held by the instance.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa
{
    public class ConsultarArquivosBancosCaixa
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in is shared with the caller; without one, a new DataBaseEntities is
        /// created and kept for this instance.
        /// </summary>
        public ConsultarArquivosBancosCaixa(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_ArquivosBancosCaixaConsulta> CarregarDados(int CodFinanceiroBancosCaixa, int CodUsuarios, int page, int pageSize,
            out int totalRecords, SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // A positive CodFinanceiroBancosCaixa wins and CodUsuarios is then ignored; zero or
            // less falls back to the user filter. Example: (5, 9) lists rows with code 5 from any
            // user, while (0, 9) lists user 9's rows whatever their code. The projection leaves
            // CodUsuarios and Icone unset.
            var query = CodFinanceiroBancosCaixa > 0 ?
                        _db.TAB_FinanceiroBancosCaixaArquivos.Where(bc => bc.CodFinanceiroBancosCaixa == CodFinanceiroBancosCaixa)
                               .Select(bc => new MV_ArquivosBancosCaixaConsulta
                               {
                                   Cod = bc.Cod,
                                   Descricao = bc.Descricao,
                                   Arquivo = bc.Arquivo
                               })
                        :
                        _db.TAB_FinanceiroBancosCaixaArquivos.Where(bc => bc.CodUsuarios == CodUsuarios)
                               .Select(bc => new MV_ArquivosBancosCaixaConsulta
                               {
                                   Cod = bc.Cod,
                                   Descricao = bc.Descricao,
                                   Arquivo = bc.Arquivo
                               });

            // Ordering is applied before paging so that each page follows Descricao order; any
            // value but Ascending, the default included, sorts descending.
            if (direcaoOrdem == SortDirection.Ascending)
                query = query.OrderBy(x => x.Descricao); // Ascedente   
            else
                query = query.OrderByDescending(x => x.Descricao); // Descedente 

            var resultado = new Paginacao<MV_ArquivosBancosCaixaConsulta>().MontaQuery(query, page, pageSize);

            var lista = resultado.Query.ToList();
            // totalRecords is taken from the pager's QuantidadeRegistros, not from the size of the
            // returned page.
            totalRecords = resultado.QuantidadeRegistros;

            var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            string pastaBancosCaixa;
            if (lista.Count > 0)
            {
                pastaBancosCaixa = pathCliente.BancosCaixaFolder(lista[0].Cod);
                pastaBancosCaixa = HttpContext.Current.Request.MapPath(pastaBancosCaixa);
            }

            // Icone is built in memory for each row from the stored Arquivo value; an empty page
            // returns an empty list.
            foreach (var arquivosBancosCaixaConsulta in lista)
            {
                arquivosBancosCaixaConsulta.Icone = ArquivosHelper.RetornaIconeArquivo(arquivosBancosCaixaConsulta.Arquivo, "font-22");
            }

            return lista;
        }

        /// <summary>
        /// Returns the Arquivo value, not Descricao, of the row with that Cod, or null when no row
        /// matches.
        /// </summary>
        public string RetornaDescricaoArquivo(int CodFinanceiroBancosCaixaArquivos)
        {
            return _db.TAB_FinanceiroBancosCaixaArquivos.Where(arq => arq.Cod == CodFinanceiroBancosCaixaArquivos)
                            .Select(arq => arq.Arquivo)
                            .FirstOrDefault();
        }
    }
}
