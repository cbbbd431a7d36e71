/*
 * Maps a cost center allocation row of a financial title, with an optional sub-center, and
 * validates it through the same inherited Validar flow. Only include does any work.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    ///<summary>
    /// Centros de custo e subcentros de custo de contas a pagar (financeiroTitulos)
    ///</summary>
    public class TAB_FinanceiroTitulosCentrosCusto : EntidadeRN, IEntidade
    {
        public TAB_FinanceiroTitulosCentrosCusto() { }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
        }

        protected override void ValidarAoAtualizar()
        {
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        /// <summary>
        /// When ConversorHelper.Int gives 0 for the sub-center code, the code is cleared to null so
        /// the row is saved without a sub-center. This runs on include only, so an update keeps
        /// whatever value it carries.
        /// </summary>
        private void AjustaCampos()
        {
            if (ConversorHelper.Int(CodSubCentrosCusto) == 0) CodSubCentrosCusto = null;
        }

        public int Cod { get; set; }

        public int CodFinanceiroTitulos { get; set; }

        public int CodCentrosCusto { get; set; }

        public decimal Valor { get; set; }

        public int? CodSubCentrosCusto { get; set; }

        public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
    }
}
