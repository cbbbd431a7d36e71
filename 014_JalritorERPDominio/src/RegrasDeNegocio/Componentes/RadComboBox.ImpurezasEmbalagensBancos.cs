/*
 * Fills Telerik combo boxes with Cod/Descricao pairs read through the shared db context. Each
 * method projects rows into anonymous objects and passes them as a list to
 * RadComboBoxHelper.MontaComboBox, together with flags for the blank item and checkboxes. Impurity
 * discounts are filtered by impurity type and culture type, and grain types are found by matching
 * grain products on culture. Packaging, grades and routes are loaded whole and sorted by
 * description. The bank method turns one company code into a list and forwards it to another
 * MontaComboBoxBancos overload.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        public void MontaComboBoxDescontosImpurezas(Telerik.Web.UI.RadComboBox comboBox, int codCulturasTipo, TipoImpureza tipoImpureza = TipoImpureza.Impureza)
        {
            // The join keeps a discount only if its CodCulturasTipos matches a culture-type row
            // whose Cod equals codCulturasTipo. AsNoTracking reads the rows without change
            // tracking.
            var descontosImpurezas = db.TAB_DescontosImpurezas.AsNoTracking()
                .Join(db.TAB_CulturasTipos.AsNoTracking(), di => di.CodCulturasTipos, cult => cult.Cod, (di, cult) => new { di, cult })
                .Where(h => h.di.TipoImpureza == tipoImpureza && h.cult.Cod == codCulturasTipo);

            var objs = descontosImpurezas.Select(x => new { Cod = x.di.Cod, x.di.Descricao });

            objs = objs.OrderBy(x => x.Descricao);

            // Count() runs its own query before ToList does. If exactly one discount matches,
            // permiteLimpar is false; zero, two or more matches give true.
            bool permiteLimpar = objs.Count() == 1 ? false : true; 

            // permiteLimpar sits in the argument slot where the other methods pass branco, and
            // checkboxes are always off here.
            RadComboBoxHelper<TAB_DescontosImpurezas>.MontaComboBox(comboBox, objs.ToList<object>(), x => x.Cod, y => y.Descricao, permiteLimpar, false);
        }
        public void MontaComboBoxCulturasTiposGrao(Telerik.Web.UI.RadComboBox comboBox, int codProdutos, bool branco, bool mostraCheckBox = false)
        {
            // One grain type is emitted for each matching product row with CodProdutos equal to
            // codProdutos, so two such rows on the same culture list it twice. No ordering is
            // applied.
            var objs = from cultipograo in db.TAB_CulturasTiposGrao
                       from prod in db.TAB_ProdutosGraos.Where(x => cultipograo.CodCulturas == x.CodCulturas)
                       where prod.CodProdutos == codProdutos
                       select new { Cod = cultipograo.Cod, cultipograo.Descricao };

            RadComboBoxHelper<TAB_CulturasTiposGrao>.MontaComboBox(comboBox, objs.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }
        public void MontaComboBoxEmbalagens(Telerik.Web.UI.RadComboBox comboBox, bool branco, bool mostraCheckBox = false)
        {
            var objs = db.TAB_Embalagens.OrderBy(e => e.Descricao).Select(e => new { e.Cod, e.Descricao });
            RadComboBoxHelper<TAB_Embalagens>.MontaComboBox(comboBox, objs.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }
        public void MontaComboBoxProdutosGrade(Telerik.Web.UI.RadComboBox comboBox, bool branco, bool mostraCheckBox = false)
        {
            var objs = db.TAB_ProdutosGrade.OrderBy(grade => grade.Descricao).Select(grade => new { grade.Cod, grade.Descricao });
            RadComboBoxHelper<TAB_ProdutosGrade>.MontaComboBox(comboBox, objs.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }

        public void MontaComboBoxRotas(Telerik.Web.UI.RadComboBox comboBox, bool branco, bool mostraCheckBox = false)
        {
            var objs = db.TAB_Rotas.OrderBy(r => r.Descricao).Select(r => new { r.Cod, r.Descricao });
            RadComboBoxHelper<TAB_Rotas>.MontaComboBox(comboBox, objs.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }

        public void MontaComboBoxBancos(Telerik.Web.UI.RadComboBox comboBox, bool branco = false, bool mostraCheckBox = false, int codEmpresas = 0, bool mostrarImagemBanco = true, bool emiteBoleto = false, bool realizarMovimentacao = false, bool controlarFechamentoCaixa = false, bool possuiIntermediadorPagamentoIDContaBancaria = false, bool possuiConvenioPagamento = false, bool utilizarPIX = false, TipoDeIntermediadorPagamento? tipoDeIntermediadorPagamento = null)
        {
            List<int> codigosEmpresas = new List<int>();
            // A codEmpresas of zero or less leaves the list empty. Any positive value becomes a
            // one-item list.
            if (codEmpresas > 0)
                codigosEmpresas.Add(codEmpresas);
            MontaComboBoxBancos(comboBox, branco, mostraCheckBox, codigosEmpresas, mostrarImagemBanco, emiteBoleto, realizarMovimentacao, controlarFechamentoCaixa, possuiIntermediadorPagamentoIDContaBancaria, possuiConvenioPagamento, utilizarPIX, tipoDeIntermediadorPagamento, false);
        }
    }
}
