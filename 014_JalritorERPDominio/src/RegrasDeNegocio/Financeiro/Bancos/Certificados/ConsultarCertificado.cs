/*
 * Builds a query over the certificates of one bank and projects each row into MV_Certificado,
 * optionally keeping only active ones and sorting by a column named in a string. The query is only
 * built here and runs when the caller enumerates it, so the context given to or created by the
 * constructor must still be alive then.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Certificados
{
    using Repositorio;
    using System.Linq;
    using System.Web.UI.WebControls;
    using Entidades;

    public class ConsultarCertificado
    {
        private DataBaseEntities db;

        /// <summary>
        /// A shared context lets callers use this query inside the same unit of work as other
        /// operations; passing null makes the class create and keep its own context.
        /// </summary>
        public ConsultarCertificado(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Only Cod, CodBancos, the two dates, Status and Ativo are filled; every other
        /// MV_Certificado member keeps its default, so Edit is false and the key and certificate
        /// byte arrays are null.
        /// </summary>
        public IQueryable<MV_Certificado> CarregarDados(int codBancos, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, bool somenteAtivo = false)
        {
            var result =
               this.db.TAB_BancosCertificados.Where(bc => bc.CodBancos == codBancos)
               .Select(bc => new MV_Certificado
               {
                   Cod = bc.Cod,
                   CodBancos = bc.CodBancos,
                   DataCriacao = bc.DataCriacao,
                   DataVencimento = bc.DataVencimento,
                   Status = bc.Status,
                   Ativo = bc.Ativo
               });

            if (somenteAtivo)
                result = result.Where(x => x.Ativo == true);

            // The match is exact and case-sensitive: "status" or an empty string falls to the
            // default branch.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.Cod);
                    else
                        result = result.OrderByDescending(x => x.Cod);
                    break;
                case "DataCriacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.DataCriacao);
                    else
                        result = result.OrderByDescending(x => x.DataCriacao);
                    break;
                case "DataVencimento":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.DataVencimento);
                    else
                        result = result.OrderByDescending(x => x.DataVencimento);
                    break;
                case "Status":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.Status);
                    else
                        result = result.OrderByDescending(x => x.Status);
                    break;
                // Unknown names sort ascending by Cod and ignore direcaoOrdem, so ordem "" with
                // the default Descending still returns Cod 1, 2, 3.
                default:
                    result = result.OrderBy(x => x.Cod);
                    break;
            }

            return result;
        }
    }
}
