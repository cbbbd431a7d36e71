namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    using Repositorio;
    using Repositorio.ModelERP;
    using System.Data.Entity;
    using System.Linq;
    using Util.UI;

    /// <summary>
    /// Componentes de Combo utilizados no ERP
    /// </summary>
    public partial class RadComboBox
    {
        /// <summary>
        /// Monta a ComboBox com os SubCentros de Custos
        /// </summary>
        /// <param name="comboBox">RadComboBox que será montada</param>
        /// <param name="somenteAtivos">Se true, apenas os SubCentros de Custos ativos serão retornados</param>
        /// <param name="codCentrosCusto">Se maior que -1, apenas os SubCentros de Custos do CentroCusto cujo o código for o informado serão retornados</param>
        /// <param name="branco">Se true, adiciona um valor em branco no inicio da combo</param>
        /// <param name="mostrarCodigo">Se true, mostra o código na descrição</param>
        /// <param name="codFuncionarios">Se maior que 0, seleciona o SubCentro de Custo do funcionário informado</param>
        public void MontaComboBoxSubCentrosCusto(Telerik.Web.UI.RadComboBox comboBox, bool somenteAtivos, int codCentrosCusto = -1, bool branco = false, bool mostrarCodigo = true, int codFuncionarios = 0)
        {
            // Left join keeps sub-centres with no cost-centre link. Without a centre filter, the
            // link fields are projected as 0, so Distinct collapses the one-row-per-link result to
            // one row per sub-centre. With a filter, the link values are kept for the checks
            // below, and a missing link's situation becomes 0.
            var sacc = db.TAB_SubCentrosCusto.GroupJoin(db.TAB_CentrosCustoSubCentrosCusto, sub => sub.Cod, subCent => subCent.CodSubCentrosCusto,
                                            (sub, subCentGrupo) => new { sub, subCentGrupo })
                                        .SelectMany(h => h.subCentGrupo.DefaultIfEmpty(),
                                                    (h, subCent) => new
                                                    {
                                                        Cod = h.sub.Cod,
                                                        CodCentrosCusto = codCentrosCusto > -1 ? subCent.CodCentrosCusto : 0,
                                                        Descricao = mostrarCodigo == true ? h.sub.Cod.ToString() + " - " + h.sub.Descricao : h.sub.Descricao,
                                                        Ordenacao = h.sub.Descricao,
                                                        Situacao = h.sub.Situacao,
                                                        SituacaoCentroCusto = codCentrosCusto > -1 ? (int)((byte?)subCent.Situacao ?? (byte)0) : 0
                                                    })
                                        .Distinct();

            // Situation 0 is always listed and 1 only when suspended ones are wanted. Any other
            // situation is never listed.
            if (somenteAtivos)
                sacc = sacc.Where(x => x.Situacao == 0);
            else
                sacc = sacc.Where(x => x.Situacao == 0 || x.Situacao == 1);

            if (codCentrosCusto > -1)
            {
                // Unlinked rows carry a null centre code here, so they never match and drop out.
                sacc = sacc.Where(x => x.CodCentrosCusto == codCentrosCusto);
                // The link's own situation is filtered by the same rule as the sub-centre's.
                if (somenteAtivos)
                    sacc = sacc.Where(x => x.Situacao == 0 && x.SituacaoCentroCusto == 0);
                else
                    sacc = sacc.Where(x => (x.Situacao == 0 || x.Situacao == 1) && (x.SituacaoCentroCusto == 0 || x.SituacaoCentroCusto == 1));
            }

            comboBox.Attributes.Add("Tabela", "TAB_SubCentrosCusto");
            // Ordered by the bare description, so the optional code prefix does not change the
            // order.
            RadComboBoxHelper<TAB_CentrosCusto>.MontaComboBox(comboBox, sacc.OrderBy(x => x.Ordenacao).ToList<object>(), x => x.Cod, y => y.Descricao, branco);

            if (codFuncionarios > 0)
            {
                // Both an unknown employee and one with no sub-centre give 0.
                int codSubCentrosCusto = db.TAB_Funcionarios.Where(fun => fun.Cod == codFuncionarios).Select(fun => fun.CodSubCentrosCusto ?? 0).FirstOrDefault();
                RadComboBoxHelper.MostraComboBox(comboBox, codSubCentrosCusto);
            }
        }

        /// <summary>
        /// Monta a ComboBox com os níveis de premiação.
        /// </summary>
        /// <param name="comboBox">RadComboBox que será montada</param>
        /// <param name="checkBox">Se true, adiciona checkbox para seleção dos itens</param>
        /// <param name="branco">Se true, adiciona um valor em branco no inicio da combo</param>
        public void MontaComboBoxNiveisPremiacoes(Telerik.Web.UI.RadComboBox comboBox, bool checkBox = false, bool branco = false)
        {
            // Levels are listed by code, not by description.
            var nivel = db.TAB_NiveisPremiacoes.OrderBy(niv => niv.Cod)
                                             .Select(niv => new { niv.Cod, niv.Descricao })
                                             .ToList<object>();
            RadComboBoxHelper<TAB_NiveisPremiacoes>.MontaComboBox(comboBox, nivel, x => x.Cod, y => y.Descricao, branco, checkBox);
        }


    }
}
