/*
 * Builds the rows behind the register 1601 totals. It runs five source queries with the same
 * filtro and merges them into one IQueryable, which stays deferred until a caller such as
 * Registro1601 consumes it.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public partial class Movimento
    {
        DataBaseEntities db;
        /// <summary>
        /// Uses the caller's context when one is passed, so the merged query and the caller's
        /// grouping share one context. With null, a new DataBaseEntities is created.
        /// </summary>
        public Movimento(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Union has set semantics, so a row identical in every field, whether within one source or
        /// across sources, appears only once. A later sum therefore counts two equal entries once.
        /// </summary>
        public IQueryable<Entidades.Movimento> Gerar(FiltrosEFD filtro)
        {
            // CONSULTAS - LANÇAMENTOS CAIXA AVULSOS
            IQueryable<Entidades.Movimento> dadosLancamentosCaixa = CarregarLancamentosCaixaAvulsos(filtro);

            // CONSULTAS - NFs
            IQueryable<Entidades.Movimento> dadosNotas = CarregarNotas(filtro);

            // CONSULTAS - CTEs
            IQueryable<Entidades.Movimento> dadosCtes = CarregarCtes(filtro);

            // CONSULTAS - CTEs OS
            IQueryable<Entidades.Movimento> dadosCteOS = CarregarCteOS(filtro);

            // CONSULTAS - CARTOES
            IQueryable<Entidades.Movimento> dadosCaixaCartao = CarregarCartoes(filtro);

            // DADOS A SEREM GERADOS NO REGISTRO 1601
            IQueryable<Entidades.Movimento> dadosRegistro1601 = dadosLancamentosCaixa
                .Union(dadosNotas)
                .Union(dadosCtes)
                .Union(dadosCteOS)
                .Union(dadosCaixaCartao);

            return dadosRegistro1601;
        }
    }
}
