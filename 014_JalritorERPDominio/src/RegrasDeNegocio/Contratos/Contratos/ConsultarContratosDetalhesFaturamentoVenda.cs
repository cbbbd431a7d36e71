/*
 * Builds a query of one contract's sale billing installments, each joined to its invoice if there
 * is one, and sorts it by the column name and direction the caller gives. Installments without an
 * invoice still appear, with an empty invoice number and DateTime.MinValue as the invoice date.
 * The query is returned unexecuted, so it runs against the context only when the caller enumerates
 * it.
 */
using System;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Web.UI.WebControls;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    /// <summary>
    /// Consulta as parcelas de faturamento de venda de um contrato
    /// </summary>
    public class ConsultarContratosDetalhesFaturamentoVenda
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in is shared with the caller; with null, the class creates its own.
        /// </summary>
        public ConsultarContratosDetalhesFaturamentoVenda(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ContratosDetalhesFaturamentoVenda> CarregarDados(int codContratos, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // The from with DefaultIfEmpty forms a left outer join, so nota is null whenever
            // CodNotas matches no invoice.
            var dados = from det in _db.TAB_ContratosDetalhesFaturamentoVenda
                        from nota in _db.TAB_Notas.Where(x => x.Cod == det.CodNotas).DefaultIfEmpty()
                        where det.CodContratos == codContratos
                        select new MV_ContratosDetalhesFaturamentoVenda
                        {
                            Cod = det.Cod,
                            Data = det.Data,
                            Valor = det.Valor,
                            NumeroNota = nota != null ? nota.NumeroNota.ToString() : "",
                            DataNota = nota != null ? nota.DataEmissao : DateTime.MinValue
                        };

            // ordem must match "Data" or "Valor" exactly and is case-sensitive. Any other value,
            // such as "" or "valor", falls to the default branch, which sorts by Data ascending
            // and ignores direcaoOrdem.
            switch (ordem)
            {
                case "Data":
                    if (direcaoOrdem == SortDirection.Ascending)
                        dados = dados.OrderBy(x => x.Data);
                    else
                        dados = dados.OrderByDescending(x => x.Data);
                    break;

                case "Valor":
                    if (direcaoOrdem == SortDirection.Ascending)
                        dados = dados.OrderBy(x => x.Valor);
                    else
                        dados = dados.OrderByDescending(x => x.Valor);
                    break;

                default:
                    dados = dados.OrderBy(x => x.Data);
                    break;
            }

            return dados;
        }
    }
}
