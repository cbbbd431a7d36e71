/*
 * Builds the PIS/COFINS contribution and credit apuração by filling a shared MV_Apuracao from a
 * list of movement rows and a filter. GeraApuracao copies the filter into fields, which the later
 * steps read instead of the filter. It then runs credit, contribution, adjustment and
 * balance-control generation, and finally the exempt-revenue M400/M410 and M800/M810 records. When
 * saldos are updated, the database context held by the instance is saved midway.
 * GeraRegistroM400M800 uses reflection to group child records by CST into generic parent records.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {

        private Jalritor.ERP.Dominio.Repositorio.DataBaseEntities _db;
        private List<MV_Movimento> _movimento;
        private MV_Apuracao _apuracao;

        private int _codEmpresasMatriz;
        private string _naturezaPessoaJuridica;
        private int _anoMes;
        private string _indicadorTipoSociedadeCooperativa;
        private Jalritor.Util.RegimeApuracaoContribuicoes _regimeApuracaoContribuicao;
        private bool _atualizarSaldos;
        private bool _utilizarSaldoAnterior;
        private byte _codigoTipoContribuicaoApurada;

        private List<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_EFDContribuicoesSaldosCreditos> tabEFDContribuicoesSaldosCreditos = new List<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_EFDContribuicoesSaldosCreditos>();
        private List<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_EFDContribuicoesSaldosValoresRetidosFonte> tabEFDContribuicoesSaldosValoresRetidosFonte = new List<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_EFDContribuicoesSaldosValoresRetidosFonte>();

        private List<MV_M100> registroM100;
        private List<MV_M105> registroM105;
        private List<MV_M110> registroM110;

        private MV_M200 registroM200;
        private List<MV_M210> registroM210;
        private List<MV_M211> registroM211;
        private List<MV_M220> registroM220;

        private List<MV_M500> registroM500;
        private List<MV_M505> registroM505;
        private List<MV_M510> registroM510;

        private MV_M600 registroM600;
        private List<MV_M610> registroM610;
        private List<MV_M611> registroM611;
        private List<MV_M620> registroM620;

        /// <summary>
        /// When no context is passed, the instance creates its own DataBaseEntities, so the caller
        /// can share a context to have SaveChanges include its own pending changes.
        /// </summary>
        public GeraRegistroApuracao(Jalritor.ERP.Dominio.Repositorio.DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new Jalritor.ERP.Dominio.Repositorio.DataBaseEntities();
        }

        private List<MV_Movimento> AjustaMovimentoAliquotasDiferenciadas(List<MV_Movimento> movimento)
        {
            return movimento;
        }

        /// <summary>
        /// The object behind apuracao is stored in _apuracao and filled in place, and that same
        /// reference is returned.
        /// </summary>
        public MV_Apuracao GeraApuracao(ref MV_Apuracao apuracao, List<MV_Movimento> movimento, Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades.Filtros filtro)
        {
            // Every field is assigned before any generation step runs, because
            // GeraRegistrosCreditoContribuicao and its helpers read _anoMes, _atualizarSaldos and
            // _apuracao rather than the filter.
            _apuracao = apuracao;
            _movimento = movimento;
            _anoMes = filtro.AnoMes;
            _naturezaPessoaJuridica = filtro.NaturezaPessoaJuridica;
            _atualizarSaldos = filtro.AtualizarSaldos;
            _utilizarSaldoAnterior = filtro.UtilizarSaldoAnterior;
            _regimeApuracaoContribuicao = filtro.RegimeApuracaoContribuicao;
            _codigoTipoContribuicaoApurada = filtro.CodigoIndicadorTipoContribuicaoApurada;
            _indicadorTipoSociedadeCooperativa = filtro.IndicadorTipoSociedadeCooperativa;
            _codEmpresasMatriz = filtro.CodEmpresasMatriz;

            VerificaSaldosAjustesSemMatriz();

            movimento = AjustaMovimentoAliquotasDiferenciadas(movimento);
            GeraRegistrosCreditoContribuicao(filtro);

            if (filtro.GerarApuracao)
            {
                GeraRegistroFolhaSalario();
            }

            return _apuracao;
        }

        /// <summary>
        /// The method is public but relies on the fields set by GeraApuracao, so calling it
        /// directly first leaves them at their defaults, for example _anoMes as 0 and _apuracao as
        /// null.
        /// </summary>
        public void GeraRegistrosCreditoContribuicao(Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades.Filtros filtro)
        {
            // These totals are passed by ref so that the credit step can write values that the
            // contribution and adjustment steps then read; the order of the calls below carries
            // that data.
            decimal vlSaldo = 0, vlTotCredApurado = 0;
            decimal vlRecTotal = 0, vlTotContDev = 0;

            if (filtro.GerarApuracao)
            {

                // With _atualizarSaldos set, the month's saved credit balance is removed through
                // ApagaSaldoCreditoMesApuracao before the credit is recomputed.
                if (_atualizarSaldos)
                {
                    ApagaSaldoCreditoMesApuracao(_anoMes);
                }

                GeraApuracaoCredito(ref vlSaldo, ref vlTotCredApurado);
                GeraApuracaoContribuicao(ref vlRecTotal, ref vlTotContDev, vlSaldo, vlTotCredApurado, false);

                // Credit adjustment runs only under the exclusively non-cumulative regime, and it
                // receives the four totals left by the two calls above.
                if (
                    _regimeApuracaoContribuicao == Util.RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo
                )
                {
                    AjustaCreditosPISCOFINS(vlRecTotal, vlSaldo, vlTotContDev, vlTotCredApurado);
                }

                // A single SaveChanges persists the removal and whatever the generation steps
                // above queued on _db, and it happens only when saldos are being updated.
                if (_atualizarSaldos) _db.SaveChanges();

                // Both M200 and M600 must already exist on _apuracao, since their M205 and M605
                // lists are read here and a null would throw.
                GeraM205M605(_apuracao.M200, _apuracao.M200.M205);
                GeraM205M605(_apuracao.M600, _apuracao.M600.M605);

                // Balance control records are produced only when balances are being written or a
                // previous balance is in use.
                if (_atualizarSaldos || _utilizarSaldoAnterior)
                {
                    GeraRegistrosControleCreditos();
                    GeraRegistrosControleValoresRetidos();
                }
            }

            // Exempt-revenue records are generated even when GerarApuracao is false.
            GeraRegistrosContribuicaoIsenta();
        }

        /// <summary>
        /// Groups zero-valued movements with an exempt CST (4, 6, 7, 8, 9) from the listed source
        /// registers by NaturezaReceita, CST and PIS/COFINS type. For example, two PIS rows with
        /// the same nature and CST 6 and receita bruta 100 and 50 become one group with
        /// ValorReceitaBruta 150. CodigoConta is taken from the first row of each group.
        /// </summary>
        private void GeraRegistrosContribuicaoIsenta()
        {
            List<int> cstIsentas = new List<int>() { 4, 6, 7, 8, 9 }; // Lista de CST Isentas
            List<string> registros = new List<string>() { "A170", "C170", "C481", "C491", "C485", "C495", "F100", "D201", "D205" };

            var dadosISENTA = _movimento
               .Where(mov => registros.Contains(mov.Registro) && cstIsentas.Contains(mov.CST) && mov.Valor == 0)
               .GroupBy(mov => new { mov.NaturezaReceita, mov.CST, mov.TipoPisCofins }, mov => new { mov })
               .Select(g => new {
                   Tipo = g.Key.TipoPisCofins,
                   NaturezaReceita = g.Key.NaturezaReceita,
                   CST = g.Key.CST,
                   BaseCalculo = g.Sum(x => x.mov.BaseCalculo),
                   ValorReceitaBruta = g.Sum(x => x.mov.ReceitaBruta),
                   Valor = g.Sum(x => x.mov.Valor),
                   Aliquota = 0.00m,
                   CodigoConta = g.Select(x => x.mov.CodigoConta).FirstOrDefault()
               })
               .ToList();

            List<MV_M410> registroM410 = new List<MV_M410>();
            // PIS groups are ordered by nature and then by CST before they become M410 entries,
            // and the same order is used for COFINS and M810 below.
            foreach (var item in dadosISENTA.Where(x => x.Tipo == Jalritor.ERP.Dominio.Repositorio.ModelERP.TipoPISCOFINS.PIS).OrderBy(x => x.NaturezaReceita).ThenBy(x => x.CST))
            {
                GeraM410M810(ref registroM410, item.NaturezaReceita, item.ValorReceitaBruta, item.CST, item.CodigoConta);
            }

            GeraRegistroM400M800(_apuracao.M400, registroM410);

            List<MV_M810> registroM810 = new List<MV_M810>();
            foreach (var item in dadosISENTA.Where(x => x.Tipo == Jalritor.ERP.Dominio.Repositorio.ModelERP.TipoPISCOFINS.COFINS).OrderBy(x => x.NaturezaReceita).ThenBy(x => x.CST))
            {
                GeraM410M810(ref registroM810, item.NaturezaReceita, item.ValorReceitaBruta, item.CST, item.CodigoConta);
            }

            GeraRegistroM400M800(_apuracao.M800, registroM810);
        }

        /// <summary>
        /// For each distinct CST among the children, creates one T with CST, VL_TOT_REC as the sum
        /// of the children's VL_REC, and the first COD_CTA. That T holds fresh copies of those
        /// children, so children with CST 6, 6 and 7 yield two parents with two and one children. T
        /// and TFilho must expose the named properties, and VL_REC must hold a boxed decimal for
        /// the sum cast.
        /// </summary>
        private void GeraRegistroM400M800<T, TFilho>(List<T> registro, List<TFilho> registrosFilhos)
        {
            PropertyInfo natRecProp = typeof(TFilho).GetProperty("NAT_REC");
            PropertyInfo cstProp = typeof(TFilho).GetProperty("CST");
            PropertyInfo valorReceitaProp = typeof(TFilho).GetProperty("VL_REC");
            PropertyInfo codigoContaProp = typeof(TFilho).GetProperty("COD_CTA");

            // Step 1: Convert registrosFilhos to a list of anonymous objects with the dynamic properties
            var registrosFilhosData = registrosFilhos.Select(r => new {
                CST = cstProp.GetValue(r).ToString(),
                NaturezaReceita = natRecProp.GetValue(r),
                ValorReceita = valorReceitaProp.GetValue(r),
                CodigoConta = codigoContaProp.GetValue(r)
            }).ToList();

            // Step 2: Group the data by CST and sum ValorReceita
            var grouped = registrosFilhos
                .GroupBy(r => cstProp.GetValue(r))
                .Select(g => new
                {
                    CST = g.Key.ToString(),  // Ensure CST is treated as a string
                    ValorReceita = g.Sum(r => (decimal)valorReceitaProp.GetValue(r)),
                    CodigoConta = g.Select(r => codigoContaProp.GetValue(r)).FirstOrDefault()
                });

            // Step 3: Process the grouped data
            foreach (var itemCST in grouped)
            {
                // The list name is fixed, but it holds the copies of children for the current CST
                // whatever TFilho is.
                List<TFilho> registroM810 = new List<TFilho>();

                // Here we filter by CST and select the filtered items
                var filteredRegistrosFilhos = registrosFilhosData
                    .Where(x => x.CST == itemCST.CST)  // Direct comparison as both are strings
                    .ToList();

                // Each child is rebuilt from the snapshot taken in step 1, with Convert.ChangeType
                // turning the string CST back into the property's own type.
                foreach (var regNivel2 in filteredRegistrosFilhos)
                {
                    var itemM810 = Activator.CreateInstance<TFilho>();  // Instantiate TFilho

                    // Dynamically assign values
                    PropertyInfo cstPropM810 = typeof(TFilho).GetProperty("CST");
                    cstPropM810.SetValue(itemM810, Convert.ChangeType(regNivel2.CST, cstPropM810.PropertyType));

                    PropertyInfo natRecPropM810 = typeof(TFilho).GetProperty("NAT_REC");
                    natRecPropM810.SetValue(itemM810, Convert.ChangeType(regNivel2.NaturezaReceita, natRecPropM810.PropertyType));

                    PropertyInfo valorReceitaPropM810 = typeof(TFilho).GetProperty("VL_REC");
                    valorReceitaPropM810.SetValue(itemM810, Convert.ChangeType(regNivel2.ValorReceita, valorReceitaPropM810.PropertyType));

                    PropertyInfo codigoContaPropM810 = typeof(TFilho).GetProperty("COD_CTA");
                    codigoContaPropM810.SetValue(itemM810, Convert.ChangeType(regNivel2.CodigoConta, codigoContaPropM810.PropertyType));

                    registroM810.Add(itemM810);
                }

                // The parent is created only after all of its children, so the list assigned below
                // is complete.
                var itemM800 = Activator.CreateInstance<T>();  // Instantiate T

                // Dynamically assign values to the parent (T)
                PropertyInfo cstPropM800 = typeof(T).GetProperty("CST");
                cstPropM800.SetValue(itemM800, Convert.ChangeType(itemCST.CST, cstPropM800.PropertyType));

                PropertyInfo valorReceitaPropM800 = typeof(T).GetProperty("VL_TOT_REC");
                valorReceitaPropM800.SetValue(itemM800, Convert.ChangeType(itemCST.ValorReceita, valorReceitaPropM800.PropertyType));

                PropertyInfo codigoContaPropM800 = typeof(T).GetProperty("COD_CTA");
                codigoContaPropM800.SetValue(itemM800, Convert.ChangeType(itemCST.CodigoConta, codigoContaPropM800.PropertyType));

                // Set the child registros
                PropertyInfo registroChildPropM800 = typeof(T).GetProperty(typeof(TFilho).Name.ToString());
                if (registroChildPropM800 != null && registroChildPropM800.PropertyType == typeof(List<TFilho>))
                {
                    registroChildPropM800.SetValue(itemM800, registroM810);
                }

                // Parents are appended to the caller's list, so any earlier entries in it are
                // kept.
                registro.Add(itemM800);
            }
        }

    }
}
