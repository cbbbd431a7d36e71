/*
 * Builds the PIS and COFINS credit assessment from the movement lines in _movimento. Eligible
 * lines are grouped into credit entries, and entries with certain CSTs are copied onto linked
 * credit codes. The entries are then turned into the M105/M100/M110 lists for PIS and the
 * M505/M500/M510 lists for COFINS, with each period total returned through a ref parameter. The
 * methods share the class fields _movimento, _db, _codEmpresasMatriz and the register lists.
 * AjustaCreditoUtilizado works out how much available credit an outstanding amount consumes, and
 * AtualizaSaldosPISCOFINS writes available and used credit to the credit balance table.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        /// <summary>
        /// Looks for a credit balance row for this company, period, credit code and tax type whose
        /// GeradoPelaApuracao flag is false. If one is found, its amounts are updated; otherwise a
        /// new row flagged as generated by the assessment is inserted.
        /// </summary>
        void AtualizaSaldosPISCOFINS(int _anoMes, int codigoCredito, decimal valorCreditoDisponivel, decimal valorCreditoDescontado, TipoPISCOFINS piscofins)
        {
            var filtro = new ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades.Filtros();
            filtro.CodEmpresasMatriz = _codEmpresasMatriz;
            filtro.AnoMes = _anoMes;
            filtro.CodigoCredito = codigoCredito;
            filtro.Tipo = piscofins;
            // FiltrarGeradoPelaApuracao turns the flag filter on, and GeradoPelaApuracao false
            // restricts the match to rows without the flag.
            filtro.FiltrarGeradoPelaApuracao = true;
            filtro.GeradoPelaApuracao = false;
            // FirstOrDefault over the int Cod values yields 0 when nothing matches, which the next
            // test reads as "no row". When several rows match, only the first Cod is used.
            int codigoSaldoCredito = new ConsultarSaldosCreditos(_db).CarregarDados(filtro).Select(x => x.Cod).FirstOrDefault();
            if (codigoSaldoCredito == 0)
            {
                var saldoCreditos = new ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades.MV_SaldosCreditos();
                saldoCreditos.Edit = false;
                saldoCreditos.Cod = 0;
                saldoCreditos.CodEmpresasMatriz = _codEmpresasMatriz;
                saldoCreditos.AnoMes = _anoMes;
                saldoCreditos.Tipo = piscofins;
                saldoCreditos.CodigoCredito = codigoCredito;
                saldoCreditos.ValorCredito = valorCreditoDisponivel;
                saldoCreditos.ValorCreditoUsado = valorCreditoDescontado;
                saldoCreditos.GeradoPelaApuracao = true;
                new GravarSaldosCreditos(_db).Gravar(saldoCreditos, false);
            }
            else
            {
                // The existing row receives the same two amounts that an insert would store.
                new AtualizaSaldosCreditos(_db).AtualizaValorCredito(codigoSaldoCredito, valorCreditoDisponivel, valorCreditoDescontado, false);
            }
        }
        
        /// <summary>
        /// Sets the register list fields and writes the PIS and COFINS period totals into the two
        /// ref arguments, then calls AtualizaApuracaoCredito.
        /// </summary>
        void GeraApuracaoCredito(ref decimal totalCreditoPeriodoPIS, ref decimal totalCreditoPeriodoCOFINS)
        {
            List<string> registros = new List<string>() { "A170", "C170", "C481", "C491", "C501", "C505", "D101", "D105", "D501", "D505", "F100", "F120", "F130" };
            // Keeps lines with CST from 50 to 69 and a positive Valor, then sums BaseCalculo and
            // Valor per key. For example, two C170 lines with CST 50 and the same code, nature and
            // rate, with values 10 and 15, become one entry with Valor 25.
            List<ValoresCredito> listaVC = _movimento.Where(mov => registros.Contains(mov.Registro) &&
                                                            mov.CST >= 50 &&
                                                            mov.CST < 70 &&
                                                            mov.Valor > 0).GroupBy(mov => new
                                                            {
                                                                TipoPisCofins = mov.TipoPisCofins,
                                                                CodigoCredito = mov.CodigoCredito,
                                                                NaturezaBaseCalculoCredito = mov.NaturezaBaseCalculoCredito,
                                                                CST = mov.CST,
                                                                Aliquota = mov.Aliquota
                                                            }, mov => new
                                                            {
                                                                mov = mov
                                                            }).Select(g => new ValoresCredito()
                                                            {
                                                                Tipo = g.Key.TipoPisCofins,
                                                                CodigoCredito = g.Key.CodigoCredito,
                                                                NaturezaBaseCalculoCredito = g.Key.NaturezaBaseCalculoCredito,
                                                                CST = g.Key.CST,
                                                                Aliquota = g.Key.Aliquota,
                                                                BaseCalculo = g.Sum(x => x.mov.BaseCalculo),
                                                                Valor = g.Sum(x => x.mov.Valor)
                                                            }).ToList();

            // The CST range guarantees two digits, so Substring(1, 1) is the second digit. For
            // example, CST 56 gives 6 and the entry is kept, while CST 50 to 52 and 60 to 62 are
            // never replicated. Entries with CodigoCredito 0 or less are skipped.
            List<ValoresCredito> listaVCCSTMenorOuIgualA50 = listaVC.Where(x => int.Parse(x.CST.ToString().Substring(1, 1)) > 2 && x.CodigoCredito > 0).ToList();
            foreach (ValoresCredito vc in listaVCCSTMenorOuIgualA50)
            {
                // The same second digit is passed on as a string; only "3" to "6" select a code
                // table in RetornaCodigosCreditosFaltantes, and other digits add nothing.
                int cst = Evvavex.Util.ConversorHelper.Int(Evvavex.Util.TextoHelper.Substring(vc.CST.ToString(), 1, 1));
                List<string> codigos = RetornaCodigosCreditosFaltantes(vc.CodigoCredito, cst.ToString());
                foreach (string codigoCredito in codigos)
                {
                    // Each linked code receives the full base and value of the source entry, not a
                    // share. Appending to listaVC inside the loop works because the loop
                    // enumerates the separate filtered list.
                    listaVC.Add(new ValoresCredito()
                    {
                        Tipo = vc.Tipo,
                        CodigoCredito = Evvavex.Util.ConversorHelper.Int(codigoCredito),
                        NaturezaBaseCalculoCredito = vc.NaturezaBaseCalculoCredito,
                        CST = vc.CST,
                        Aliquota = vc.Aliquota,
                        BaseCalculo = vc.BaseCalculo,
                        Valor = vc.Valor
                    });
                }
            }

            // Regrouping on the same five-field key merges each replicated copy with any entry
            // that already had that key, summing their base and value.
            List<ValoresCredito> novalistaVC = listaVC.GroupBy(v => new { Tipo = v.Tipo, CodigoCredito = v.CodigoCredito, NaturezaBaseCalculoCredito = v.NaturezaBaseCalculoCredito, CST = v.CST, Aliquota = v.Aliquota },
                                                               v => new { v = v }).Select(g => new ValoresCredito()
                                                               {
                                                                   Tipo = g.Key.Tipo,
                                                                   CodigoCredito = g.Key.CodigoCredito,
                                                                   NaturezaBaseCalculoCredito = g.Key.NaturezaBaseCalculoCredito,
                                                                   CST = g.Key.CST,
                                                                   Aliquota = g.Key.Aliquota,
                                                                   BaseCalculo = g.Sum(x => x.v.BaseCalculo),
                                                                   Valor = g.Sum(x => x.v.Valor)
                                                               }).ToList();
            // The lists are recreated here, so entries from an earlier call are not carried over.
            registroM100 = new List<MV_M100>();
            registroM105 = new List<MV_M105>();
            registroM110 = new List<MV_M110>();
            // Ordering by code, nature, CST and rate fixes the order in which entries are appended
            // to registroM105.
            var listaVCPis = novalistaVC.Where(x => x.Tipo == TipoPISCOFINS.PIS).ToList().OrderBy(x => x.CodigoCredito).ThenBy(x => x.NaturezaBaseCalculoCredito).ThenBy(x => x.CST).ThenBy(x => x.Aliquota);
            foreach (ValoresCredito vcPIS in listaVCPis)
            {
                decimal valorRateioPIS = GeraRateioValorBaseCalculo(vcPIS.CodigoCredito, vcPIS.CST.ToString(), vcPIS.BaseCalculo);
                // The CST goes out zero-padded to two digits, and BaseCalculo is passed in two
                // argument positions.
                GravaRegistroM105(ref registroM105, vcPIS.CodigoCredito, vcPIS.NaturezaBaseCalculoCredito, vcPIS.CST.ToString("00"), vcPIS.Aliquota, vcPIS.BaseCalculo, vcPIS.BaseCalculo, valorRateioPIS);
            }
            // M100 and M110 are derived from the finished M105 list, and the returned total
            // becomes the caller's PIS total.
            totalCreditoPeriodoPIS = GeraRegistroM100(ref registroM100, registroM105, ref registroM110);

            registroM500 = new List<MV_M500>();
            registroM505 = new List<MV_M505>();
            registroM510 = new List<MV_M510>();
            // The COFINS pass mirrors the PIS pass using the M505, M500 and M510 lists.
            var listaVCCofins = novalistaVC.Where(x => x.Tipo == TipoPISCOFINS.COFINS).ToList().OrderBy(x => x.CodigoCredito).ThenBy(x => x.NaturezaBaseCalculoCredito).ThenBy(x => x.CST).ThenBy(x => x.Aliquota);
            foreach (ValoresCredito vcCOFINS in listaVCCofins)
            {
                decimal valorRateioCOFINS = GeraRateioValorBaseCalculo(vcCOFINS.CodigoCredito, vcCOFINS.CST.ToString(), vcCOFINS.BaseCalculo);
                GravaRegistroM505(ref registroM505, vcCOFINS.CodigoCredito, vcCOFINS.NaturezaBaseCalculoCredito, vcCOFINS.CST.ToString("00"), vcCOFINS.Aliquota, vcCOFINS.BaseCalculo, vcCOFINS.BaseCalculo, valorRateioCOFINS);
            }
            totalCreditoPeriodoCOFINS = GeraRegistroM500(ref registroM500, registroM505, ref registroM510);
            // Runs only after both tax types are built.
            AtualizaApuracaoCredito();
        }
        /// <summary>
        /// Consumes available credit against the outstanding amount in valorControleContribuicao
        /// and reports the used amount, the remaining balance and whether use was total or partial.
        /// All results come back through the ref parameters, and valorControleContribuicao is
        /// reduced by what was consumed.
        /// </summary>
        void AjustaCreditoUtilizado(int codigoCredito, ref decimal valorControleContribuicao, ref decimal valorCreditoDisponivel, ref decimal valorCreditoDescontado, ref decimal saldo, ref decimal valorNovoCredito, ref IndicadorUtilizacaoCredito indicadorUtilizacaoCredito)
        {
            if (valorControleContribuicao > 0)
            {
                // Outstanding amount exceeds the credit, so all of it is used. For example, 300
                // owed against 100 available leaves 200 owed, balance 0, and 100 discounted.
                if (valorControleContribuicao > valorCreditoDisponivel)
                {
                    indicadorUtilizacaoCredito = IndicadorUtilizacaoCredito.UtilizacaoTotal;
                    valorControleContribuicao = valorControleContribuicao - valorCreditoDisponivel;
                    saldo = 0;
                    valorNovoCredito = valorCreditoDisponivel;
                    valorCreditoDescontado = valorCreditoDisponivel;
                }
                else if (valorControleContribuicao > 0)
                {
                    if (valorCreditoDisponivel < valorControleContribuicao)
                    {
                        indicadorUtilizacaoCredito = IndicadorUtilizacaoCredito.UtilizacaoTotal;
                        valorNovoCredito = valorCreditoDisponivel;
                        saldo = 0;
                        valorControleContribuicao = valorControleContribuicao - valorCreditoDisponivel;
                        valorCreditoDescontado = valorCreditoDisponivel;
                    }
                    else if (valorControleContribuicao == valorCreditoDisponivel)
                    {
                        // Exact match: for example, 100 owed against 100 available leaves balance
                        // 0 and owed 0, and counts as total use.
                        indicadorUtilizacaoCredito = IndicadorUtilizacaoCredito.UtilizacaoTotal;
                        saldo = valorCreditoDisponivel - valorControleContribuicao;
                        valorNovoCredito = valorCreditoDisponivel;
                        valorControleContribuicao = valorControleContribuicao - valorCreditoDisponivel;
                        valorCreditoDescontado = valorCreditoDisponivel;
                    }
                    else
                    {
                        // Credit exceeds the amount owed. For example, 80 owed against 100
                        // available gives partial use, balance 20, 80 discounted, and 0 left owed.
                        indicadorUtilizacaoCredito = IndicadorUtilizacaoCredito.UtilizacaoParcial;
                        saldo = valorCreditoDisponivel - valorControleContribuicao;
                        valorNovoCredito = valorControleContribuicao;
                        valorCreditoDescontado = valorControleContribuicao;
                        valorControleContribuicao = valorControleContribuicao - valorNovoCredito;
                    }
                }
            }
            else
            {
                // Nothing is owed, so no credit is consumed and the whole credit stays as balance.
                // The use is marked total only when there was no credit at all.
                indicadorUtilizacaoCredito = IndicadorUtilizacaoCredito.UtilizacaoParcial;
                if (valorCreditoDisponivel == 0)
                    indicadorUtilizacaoCredito = IndicadorUtilizacaoCredito.UtilizacaoTotal;
                valorNovoCredito = 0;
                saldo = valorCreditoDisponivel;
                valorCreditoDescontado = 0;
            }
        }
        /// <summary>
        /// Returns the credit codes that share a table entry with codigoCredito, selecting the
        /// table by the CST digit "3", "4", "5" or "6". Each table entry is a dot-separated list of
        /// codes.
        /// </summary>
        List<string> RetornaCodigosCreditosFaltantes(int codigoCredito, string cst)
        {
            List<string> codigos = null;
            var tributadoNaoTributado = new TributadoNaoTributado();
            if (cst.Equals("3"))
            {
                // Takes the first entry whose dot-separated parts include the code, then removes
                // the parts that contain the code text. Removal uses substring Contains, so any
                // part whose text includes the code's digits is dropped too.
                codigos = tributadoNaoTributado.Codigos.Where(x => x.Split('.').Contains(codigoCredito.ToString())).Select(x => x.Split('.').ToList()).FirstOrDefault();
                codigos.RemoveAll(x => x.Contains(codigoCredito.ToString()));
            }
            // Each table object is created on every call, whichever digit was passed.
            var tributadoExportacao = new TributadoExportacao();
            if (cst.Equals("4"))
            {
                codigos = tributadoExportacao.Codigos.Where(x => x.Split('.').Contains(codigoCredito.ToString())).Select(x => x.Split('.').ToList()).FirstOrDefault();
                codigos.RemoveAll(x => x.Contains(codigoCredito.ToString()));
            }
            var naoTributadoExportacao = new NaoTributadoExportacao();
            if (cst.Equals("5"))
            {
                codigos = naoTributadoExportacao.Codigos.Where(x => x.Split('.').Contains(codigoCredito.ToString())).Select(x => x.Split('.').ToList()).FirstOrDefault();
                codigos.RemoveAll(x => x.Contains(codigoCredito.ToString()));
            }
            var tributadoNaoTributadoExportacao = new TributadoNaoTributadoExportacao();
            if (cst.Equals("6"))
            {
                codigos = tributadoNaoTributadoExportacao.Codigos.Where(x => x.Split('.').Contains(codigoCredito.ToString())).Select(x => x.Split('.').ToList()).FirstOrDefault();
                codigos.RemoveAll(x => x.Contains(codigoCredito.ToString()));
            }
            // A digit outside 3 to 6 leaves codigos null and yields an empty list; otherwise a new
            // copy of the list is returned.
            return codigos == null ? new List<string>() : codigos.ToList();
        }
    }
}
