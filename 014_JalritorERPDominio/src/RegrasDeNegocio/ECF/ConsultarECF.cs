/*
 * Builds the query behind the fiscal printer list: each paf_TAB_ECFs row is projected into MV_ECF
 * and ordered by Cod. Nothing runs against the database until the caller enumerates the result, so
 * any paging or filtering the caller adds becomes part of the same SQL.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF
{
    /// <summary>
    /// The fiscal printers (ECF) registered, as their siblings (ConsultarVersoes, ConsultarModelos)
    /// list theirs: an unexecuted query tied to the given context.
    /// </summary>
    public class ConsultarECF
    {
        private DataBaseEntities db;

        public ConsultarECF(DataBaseEntities db = null)
        {
            // The returned query is bound to this context, so the context must stay alive until
            // the query is enumerated.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Only one ordering exists: by Cod, in the direction asked.
        /// </summary>
        public IQueryable<MV_ECF> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = from ecf in db.paf_TAB_ECFs
                        select new MV_ECF()
                        {
                            // Fields are copied one to one, except MFDAdicional, where a null in
                            // the column is read as false.
                            Cod = ecf.Cod,
                            DataCadastro = ecf.DataCadastro,
                            DataDesativacao = ecf.DataDesativacao,
                            Descricao = ecf.Descricao,
                            CodEmpresas = ecf.CodEmpresas,
                            DataInstalacaoSoftwareBasico = ecf.DataInstalacaoSoftwareBasico,
                            HoraInstalacaoSoftwareBasico = ecf.HoraInstalacaoSoftwareBasico,
                            NumeroSerie = ecf.NumeroSerie,
                            CodECFVersoes = ecf.CodECFVersoes,
                            IncideAcrescimoDescontoISS = ecf.IncideAcrescimoDescontoISS,
                            MFDAdicional = ecf.MFDAdicional ?? false,
                            DataFalhaEnvioArquivoEstoqueFisco = ecf.DataFalhaEnvioArquivoEstoqueFisco,
                            NumeroECF = ecf.NumeroECF
                        };

            // Any direction other than Ascending, the default included, sorts by Cod descending,
            // so the highest Cod comes first.
            return direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Cod) : query.OrderByDescending(x => x.Cod);
        }
    }
}
