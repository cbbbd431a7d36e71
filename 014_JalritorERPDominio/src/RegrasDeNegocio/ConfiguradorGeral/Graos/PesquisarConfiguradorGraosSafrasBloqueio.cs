/*
 * Looks up harvest-block settings. Pesquisar returns one setting by key and throws if it is
 * missing. PesquisarSafrasBloqueio reports whether a harvest is blocked for a company. It returns
 * an empty string when the harvest is open and an error message when it is blocked. The overload
 * that takes a nature of operation first lets some return operations through without checking the
 * block.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos
{
    public class PesquisarConfiguradorGraosSafrasBloqueio
    {
        private DataBaseEntities db;

        public PesquisarConfiguradorGraosSafrasBloqueio(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_ConfiguradorGraosSafrasBloqueio Pesquisar(int cod)
        {
            var configurador = db.TAB_ConfiguradorGraosSafrasBloqueio.Find(cod);

            if (configurador == null)
            {
                throw new RegraDeNegocioException("Bloqueio de safra não encontrado.");
            }
            return configurador;
        }

        public string PesquisarSafrasBloqueio(int safra, int codEmpresas)
        {
            // A block applies if it names this company or has no company at all. For example, a
            // setting with Safra 5 and CodEmpresas null blocks harvest 5 for every company.
            TAB_ConfiguradorGraosSafrasBloqueio configurador = db.TAB_ConfiguradorGraosSafrasBloqueio.Where(conf => conf.Safra == safra && (conf.CodEmpresas == codEmpresas || conf.CodEmpresas == null)).OrderByDescending(x => x.CodEmpresas).FirstOrDefault();

            if (configurador == null)
            {
                return "";
            }
            else
            {
                return $"Não é possível realizar a operação pois a safra {safra} informada está bloqueada";
            }
        }
        public string PesquisarSafrasBloqueio(int safra, int codEmpresas, int codNaturezaOperacao)
        {
            // A code of zero or less skips the nature lookup and goes straight to the block check.
            if (codNaturezaOperacao > 0)
            {
                // FirstOrDefault yields 0 when no nature row has DevolucaoDeposito or
                // CompraFixarDevolucao equal to 1. In that case the test is false and the block
                // check still runs.
                bool devolvePermiteOperacao = db.TAB_NaturezaOperacaoGraos.Where(nat => nat.CodNaturezaOperacao == codNaturezaOperacao && (nat.DevolucaoDeposito == 1 || nat.CompraFixarDevolucao == 1)).Select(nat => nat.CodNaturezaOperacao).FirstOrDefault() > 0;

                if (devolvePermiteOperacao)
                {
                    return "";
                }
            }
            return PesquisarSafrasBloqueio(safra, codEmpresas);
        }
    }
}
