/*
 * Builds a bank reconciliation view that places a bank's imported statement lines beside the
 * system's bank and cash entries for each day of a date range, and either returns those rows to a
 * screen or feeds them to a report. RetornaDadosTela, Gerar and GerarBytes all go through
 * CarregarDados, which stores the filters and runs GerarDadosConciliacaoBancaria. That method
 * reads statement lines, bank entries and stored reconciliation links, pairs them day by day,
 * closes each day with a balance row, and then gives every row a status. The report path also
 * builds a filter list that the Filtro subreport reads while the report renders, so data and
 * filters must be loaded before rendering.
 */
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.Report;
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using System.Web.UI;
using Microsoft.Reporting.WebForms;
using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;
using ReportDataSource = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource;
using SubreportDefinition = Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria
{
    public partial class ConciliacaoBancaria
    {
        /// <summary>
        /// Panel that Gerar renders the report into; the screen-data and byte paths do not use it.
        /// </summary>
        private UpdatePanel _upp;

        /// <summary>
        /// Filters of the current run, set by CarregarDados before any loader reads CodBancos or
        /// the date range from them.
        /// </summary>
        private FiltrosConciliacaoBancaria _filtrosConciliacaoBancaria;

        
        /// <summary>
        /// Result of the last generation. Each run replaces it with a new list, and the report
        /// binds it as its data source.
        /// </summary>
        private List<MV_ConsultaConciliacaoBancaria> _consultaConciliacaoBancarias;

        /// <summary>
        /// Header lines for the Filtro subreport, rebuilt by MontaFiltros and read later by
        /// LocalReport_SubreportProcessing during rendering.
        /// </summary>
        private List<Filtro> _filtrosImpressao;

        private DataBaseEntities _db = null;

        /// <summary>
        /// A passed-in context is used as is, so a caller can share one across objects; with none,
        /// this instance creates its own DataBaseEntities.
        /// </summary>
        public ConciliacaoBancaria(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _upp = upp;
        }

        /// <summary>
        /// Returns the rows for on-screen display. Each run builds a new list, so a list a caller
        /// already holds is not altered by a later run on this object.
        /// </summary>
        public List<MV_ConsultaConciliacaoBancaria> RetornaDadosTela(FiltrosConciliacaoBancaria filtros)
        {
            CarregarDados(filtros);
            return _consultaConciliacaoBancarias;
        }

        /// <summary>
        /// The filters are stored first because GerarDadosConciliacaoBancaria and every loader it
        /// calls read them from the field, not from parameters.
        /// </summary>
        private void CarregarDados(FiltrosConciliacaoBancaria filtros)
        {
            _filtrosConciliacaoBancaria = filtros;
            GerarDadosConciliacaoBancaria();
        }

        /// <summary>
        /// Walks each day from DataInicial to DataFinal. Each statement line of the day yields one
        /// or more rows: lines linked to bank entries through stored reconciliations are shown with
        /// those entries, unlinked lines get a suggested bank entry of equal value, and COBRANCA
        /// lines may be matched against collection entries. Bank entries of the day still unused
        /// get bank-only rows, and a balance row closes the day. Rows collect in
        /// _auxiliarConciliacaoBancaria, which also records what has already been placed.
        /// </summary>
        private void GerarDadosConciliacaoBancaria()
        {
            List<MV_ConsultaConciliacaoBancaria> _auxiliarConciliacaoBancaria = new List<MV_ConsultaConciliacaoBancaria>();
            MV_ConsultaConciliacaoBancaria _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
            List<MV_LancamentosExtrato> _lancamentosExtratos = new List<MV_LancamentosExtrato>();
            List<MV_LancamentosBanco> _lancamentosBancosCaixa = new List<MV_LancamentosBanco>();
            List<MV_ConciliacaoBancaria> _conciliacoesBancarias = new List<MV_ConciliacaoBancaria>();
            List<MV_LancamentosExtrato> _lancamentosExtratosCombinar = new List<MV_LancamentosExtrato>();
            List<MV_LancamentosBanco> _lancamentosBancosCaixaExtratosCombinar = new List<MV_LancamentosBanco>();
            List<MV_ConciliacaoBancaria> _conciliacoesBancariasCombinar = new List<MV_ConciliacaoBancaria>();
            List<int> codExtratosDistintos;
            MV_LancamentosExtrato _lancamentosExtratosCombinarPreenchido = new MV_LancamentosExtrato();
            // Current day of the loop. Matching uses exact DateTime equality against each entry's
            // Data, so an entry is found only when its Data equals this value, time of day
            // included.
            DateTime dataFiltro = _filtrosConciliacaoBancaria.DataInicial;
            // Day totals of the statement and bank values placed on rows. They are reset each day
            // and shown on the balance row.
            decimal saldoSaidaEntrada = 0;
            decimal saldoSaidaEntradaBanco = 0;
            decimal somaCobrancaExtrato;
            decimal somaCobrancaBanco;
            // existeCobraca is set when collection bank entries were attached to a COBRANCA
            // statement line, which keeps the day's remaining collection entries out of the
            // bank-only pass. existeCobracaBanco reopens that pass when grouping found no match.
            bool inserir = true;
            bool existeCobraca = false;
            bool existeCobracaBanco = false;
            // Read once up front; it decides how unlinked statement lines search for a candidate
            // bank entry.
            var tipoIntermediador = PesquisarTipoDeIntermediadorPagamento();

            _lancamentosExtratos = CarregarLancamentosExtratos();
            _lancamentosBancosCaixa = CarregarLancamentosBancos();
            // Only links that touch the loaded statement lines are fetched, each as a pair of
            // statement Cod and bank entry Cod.
            _conciliacoesBancarias = CarregarConciliacoesBancarias(_lancamentosExtratos.Select(x => x.Cod).ToList());

            // A do-while runs the body at least once, so even when DataInicial is after DataFinal
            // one day's rows and balance row are produced.
            do
            {
                saldoSaidaEntrada = 0;
                saldoSaidaEntradaBanco = 0;
                existeCobraca = false;
                existeCobracaBanco = false;
                // Day totals of the COBRANCA statement lines and of the bank entries with Cobranca
                // > 0. Automatic collection matching below needs the two to be equal. Example:
                // statement lines of 150 and 50 against collection entries of 120 and 80 give 200
                // = 200, so matching is allowed.
                somaCobrancaExtrato = _lancamentosExtratos.Where(x => x.Historico.ToUpper().Contains("COBRANCA") && x.Data == dataFiltro).Sum(x => x.Valor);
                somaCobrancaBanco = _lancamentosBancosCaixa.Where(x => x.Cobranca > 0 && x.Data == dataFiltro).Sum(x => x.Valor);

                // Statement lines of the current day, in the date order the loader returns.
                _lancamentosExtratosCombinar = _lancamentosExtratos.Where(x => x.Data == dataFiltro).ToList();
                for (int i = 0; i < _lancamentosExtratosCombinar.Count; i++)
                {
                    // Per-line state. inserir turns false when this statement line is already on a
                    // row, and that skips the whole pairing step for the line.
                    codExtratosDistintos = new List<int>();
                    inserir = true;
                    _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                    // Bank entries whose CodFinanceiroBancosCaixaExtratos points at this statement
                    // line.
                    _lancamentosBancosCaixaExtratosCombinar = _lancamentosBancosCaixa.Where(x => x.CodFinanceiroBancosCaixaExtratos == _lancamentosExtratosCombinar[i].Cod).ToList();
                    
                    if (_lancamentosBancosCaixaExtratosCombinar.Count > 0)
                    {
                        // Stored links of those bank entries. Their distinct statement codes give
                        // every statement line reconciled together with this one. Example: bank
                        // entries 7 and 8 linked to statements 30 and 31 yield [30, 31].
                        _conciliacoesBancariasCombinar = _conciliacoesBancarias.Where(x => _lancamentosBancosCaixaExtratosCombinar.Select(y => y.Cod).ToList().Contains(x.CodFinanceiroBancosCaixa)).ToList();
                        if (_conciliacoesBancariasCombinar != null && _conciliacoesBancariasCombinar.Count > 0)
                            codExtratosDistintos = _conciliacoesBancariasCombinar.Select(x => x.CodFinanceiroBancosCaixaExtratos).Distinct().ToList();
                    }
                    // With links, the first linked statement heads the row, and it need not be the
                    // current line. The row is skipped when an earlier row already shows that
                    // statement.
                    if (codExtratosDistintos.Count > 0)
                    {
                        if (_auxiliarConciliacaoBancaria.Where(x => x.CodLancamentoExtrato == codExtratosDistintos[0]).Count() == 0)
                        {
                            _lancamentosExtratosCombinarPreenchido = _lancamentosExtratos.Where(x => x.Cod == codExtratosDistintos[0]).FirstOrDefault();
                            _consultaConciliacaoBancaria.CodLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Cod;
                            _consultaConciliacaoBancaria.DataLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Data;
                            _consultaConciliacaoBancaria.HistoricoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Historico;
                            _consultaConciliacaoBancaria.DocumentoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Documento;
                            _consultaConciliacaoBancaria.ValorLancamentoExtrato = FormatHelper.Valor(_lancamentosExtratosCombinarPreenchido.Valor);
                            _consultaConciliacaoBancaria.IntermediadorPagamentoIDTransacaoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.IntermediadorPagamentoIDTransacao;                            
                            
                            // Linked statement values always count toward the day total, while the
                            // unlinked branch leaves out ignored lines.
                            saldoSaidaEntrada += _lancamentosExtratosCombinarPreenchido.Valor;
                        }
                        else
                            inserir = false;
                    }
                    else
                    {
                        // An unlinked line is shown as itself unless it is already placed. Its
                        // Ignorado flag is carried along so the status step can mark it.
                        if (_auxiliarConciliacaoBancaria.Where(x => x.CodLancamentoExtrato == _lancamentosExtratosCombinar[i].Cod).Count() == 0)
                        {
                            _consultaConciliacaoBancaria.CodLancamentoExtrato = _lancamentosExtratosCombinar[i].Cod;
                            _consultaConciliacaoBancaria.DataLancamentoExtrato = _lancamentosExtratosCombinar[i].Data;
                            _consultaConciliacaoBancaria.HistoricoLancamentoExtrato = _lancamentosExtratosCombinar[i].Historico;
                            _consultaConciliacaoBancaria.DocumentoLancamentoExtrato = _lancamentosExtratosCombinar[i].Documento;
                            _consultaConciliacaoBancaria.ValorLancamentoExtrato = FormatHelper.Valor(_lancamentosExtratosCombinar[i].Valor);
                            _consultaConciliacaoBancaria.IntermediadorPagamentoIDTransacaoLancamentoExtrato = _lancamentosExtratosCombinar[i].IntermediadorPagamentoIDTransacao;
                            _consultaConciliacaoBancaria.Ignorado = _lancamentosExtratosCombinar[i].IgnorarLancamentosAutomaticos;
                            // A line with IgnorarLancamentosAutomaticos still gets a row but adds
                            // 0 to the statement total.
                            saldoSaidaEntrada += _lancamentosExtratosCombinar[i].IgnorarLancamentosAutomaticos ? 0 : _lancamentosExtratosCombinar[i].Valor;
                        }
                        else
                            inserir = false;
                    }

                    if (inserir)
                    {
                        // Same query as above, run again for the pairing step.
                        _lancamentosBancosCaixaExtratosCombinar = _lancamentosBancosCaixa.Where(x => x.CodFinanceiroBancosCaixaExtratos == _lancamentosExtratosCombinar[i].Cod).ToList();
                        if (_lancamentosBancosCaixaExtratosCombinar.Count > 0)
                        {
                            // indice points at the next entry of codExtratosDistintos still to
                            // show; position 0 already heads the row.
                            int indice = 1;
                            for (int a = 0; a < _lancamentosBancosCaixaExtratosCombinar.Count; a++)
                            {
                                // Each linked bank entry fills the bank side of the current row,
                                // which is then added and replaced by a fresh row. CodExtrato
                                // marks the row as reconciled for the status step.
                                _consultaConciliacaoBancaria.CodLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].Cod;
                                _consultaConciliacaoBancaria.DataLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].Data;
                                _consultaConciliacaoBancaria.HistoricoLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].Historico;
                                _consultaConciliacaoBancaria.DocumentoLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].Documento;
                                _consultaConciliacaoBancaria.CodPlanoContasLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].CodPlanoContas;
                                _consultaConciliacaoBancaria.PlanoContasLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].PlanoContas;
                                _consultaConciliacaoBancaria.ValorLancamentoBanco = FormatHelper.Valor(_lancamentosBancosCaixaExtratosCombinar[a].Valor);
                                _consultaConciliacaoBancaria.CodExtrato = _lancamentosExtratosCombinar[i].Cod.ToString();
                                saldoSaidaEntradaBanco += _lancamentosBancosCaixaExtratosCombinar[a].Valor;
                                _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();

                                // When several statement lines share the links, the extra ones go
                                // on the following rows: one per bank entry while bank entries
                                // remain, and all the rest at the last bank entry.
                                if (codExtratosDistintos.Count > 1)
                                {
                                    // Once every extra statement line is placed, the remaining
                                    // bank entries get rows with only the bank side.
                                    if (codExtratosDistintos.Count - 1 < indice)
                                        continue;
                                    // At the last bank entry, each statement line not yet on any
                                    // row gets its own row, tied to that bank entry by code.
                                    if (a == _lancamentosBancosCaixaExtratosCombinar.Count - 1)
                                    {
                                        for (int extratoConciliarIndice = indice; extratoConciliarIndice <= codExtratosDistintos.Count - 1; extratoConciliarIndice++)
                                        {
                                            if (_auxiliarConciliacaoBancaria.Where(x => x.CodLancamentoExtrato == codExtratosDistintos[extratoConciliarIndice]).Count() == 0)
                                            {
                                                _lancamentosExtratosCombinarPreenchido = _lancamentosExtratos.Where(x => x.Cod == codExtratosDistintos[extratoConciliarIndice]).FirstOrDefault();
                                                _consultaConciliacaoBancaria.CodLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Cod;
                                                _consultaConciliacaoBancaria.DataLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Data;
                                                _consultaConciliacaoBancaria.HistoricoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Historico;
                                                _consultaConciliacaoBancaria.DocumentoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Documento;
                                                _consultaConciliacaoBancaria.ValorLancamentoExtrato = FormatHelper.Valor(_lancamentosExtratosCombinarPreenchido.Valor);
                                                _consultaConciliacaoBancaria.IntermediadorPagamentoIDTransacaoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.IntermediadorPagamentoIDTransacao;
                                                _consultaConciliacaoBancaria.CodExtrato = _lancamentosExtratosCombinarPreenchido.Cod.ToString();
                                                // Only the bank code is set here, so these rows show
                                                // the statement side and point at the last bank
                                                // entry.
                                                _consultaConciliacaoBancaria.CodLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[a].Cod;
                                                saldoSaidaEntrada += _lancamentosExtratosCombinarPreenchido.Valor;
                                                _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                                _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Otherwise the next statement line is written onto the
                                        // fresh row without adding it. The next bank entry then
                                        // fills the bank side and adds the shared row. indice
                                        // advances only when the line was placed.
                                        if (_auxiliarConciliacaoBancaria.Where(x => x.CodLancamentoExtrato == codExtratosDistintos[indice]).Count() == 0)
                                        {
                                            _lancamentosExtratosCombinarPreenchido = _lancamentosExtratos.Where(x => x.Cod == codExtratosDistintos[indice]).FirstOrDefault();
                                            _consultaConciliacaoBancaria.CodLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Cod;
                                            _consultaConciliacaoBancaria.DataLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Data;
                                            _consultaConciliacaoBancaria.HistoricoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Historico;
                                            _consultaConciliacaoBancaria.DocumentoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.Documento;
                                            _consultaConciliacaoBancaria.ValorLancamentoExtrato = FormatHelper.Valor(_lancamentosExtratosCombinarPreenchido.Valor);
                                            _consultaConciliacaoBancaria.IntermediadorPagamentoIDTransacaoLancamentoExtrato = _lancamentosExtratosCombinarPreenchido.IntermediadorPagamentoIDTransacao;
                                            saldoSaidaEntrada += _lancamentosExtratosCombinarPreenchido.Valor;
                                            indice++;
                                        }                                           
                                    }
                                    
                                }
                            }
                        }
                        else
                        {
                            // An unlinked line looks for a suggestion among bank entries with the
                            // same value that are neither linked nor already suggested. Without an
                            // intermediary the day must match too. For types other than NaoUtiliza
                            // and PulsarPay the empty list found above stays, so no suggestion is
                            // made.
                            if (tipoIntermediador == TipoDeIntermediadorPagamento.NaoUtiliza)
                                _lancamentosBancosCaixaExtratosCombinar = (_lancamentosBancosCaixa.Where(x => x.Valor == _lancamentosExtratosCombinar[i].Valor && x.Data == dataFiltro && x.CodFinanceiroBancosCaixaExtratos == 0 && x.Recomendado == 0)).ToList();
                            else if (tipoIntermediador == TipoDeIntermediadorPagamento.PulsarPay)
                            {
                                // Under PulsarPay, a statement line with a transaction ID matches
                                // on value and ID with no date check. Without an ID it falls back
                                // to value and day.
                                if (_lancamentosExtratosCombinar[i].IntermediadorPagamentoIDTransacao > 0)
                                    _lancamentosBancosCaixaExtratosCombinar = (_lancamentosBancosCaixa.Where(x => x.Valor == _lancamentosExtratosCombinar[i].Valor && x.CodFinanceiroBancosCaixaExtratos == 0 && x.Recomendado == 0 && x.IntermediadorPagamentoIDTransacao == _lancamentosExtratosCombinar[i].IntermediadorPagamentoIDTransacao)).ToList();
                                else
                                    _lancamentosBancosCaixaExtratosCombinar = (_lancamentosBancosCaixa.Where(x => x.Valor == _lancamentosExtratosCombinar[i].Valor && x.Data == dataFiltro && x.CodFinanceiroBancosCaixaExtratos == 0 && x.Recomendado == 0)).ToList();
                            }
                            
                            // Only the first candidate is suggested. Recomendacao holds the
                            // statement Cod, and Recomendado is set on the in-memory entry so
                            // later lines and the bank-only pass skip it.
                            if (_lancamentosBancosCaixaExtratosCombinar.Count > 0)
                            {
                                _consultaConciliacaoBancaria.CodLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[0].Cod;
                                _consultaConciliacaoBancaria.DataLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[0].Data;
                                _consultaConciliacaoBancaria.HistoricoLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[0].Historico;
                                _consultaConciliacaoBancaria.DocumentoLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[0].Documento;
                                _consultaConciliacaoBancaria.CodPlanoContasLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[0].CodPlanoContas;
                                _consultaConciliacaoBancaria.PlanoContasLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[0].PlanoContas;
                                _consultaConciliacaoBancaria.ValorLancamentoBanco = FormatHelper.Valor(_lancamentosBancosCaixaExtratosCombinar[0].Valor);
                                _consultaConciliacaoBancaria.Recomendacao = _lancamentosExtratosCombinar[i].Cod.ToString();
                                saldoSaidaEntradaBanco += _lancamentosBancosCaixaExtratosCombinar[0].Valor;
                                _lancamentosBancosCaixaExtratosCombinar[0].Recomendado = _lancamentosExtratosCombinar[i].Cod;
                                _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                            }
                            else
                            {
                                // With no candidate under PulsarPay, the statement row is added
                                // alone. It is flagged automatic when it is a COBRANCA line and
                                // the day's collection totals agree.
                                if (tipoIntermediador == TipoDeIntermediadorPagamento.PulsarPay)
                                {
                                    if (_consultaConciliacaoBancaria.HistoricoLancamentoExtrato.ToUpper().IndexOf("COBRANCA") >= 0 && somaCobrancaBanco == somaCobrancaExtrato)
                                        _consultaConciliacaoBancaria.ConciliacaoAutomatica = "1";
                                    _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                }
                                else
                                {
                                    // Otherwise, a COBRANCA line whose day totals agree is matched
                                    // against collection bank entries.
                                    if (_consultaConciliacaoBancaria.HistoricoLancamentoExtrato.ToUpper().IndexOf("COBRANCA") >= 0 && somaCobrancaBanco == somaCobrancaExtrato)
                                    {
                                        // A single COBRANCA statement line of the day takes every
                                        // collection entry of that day, whatever its link or
                                        // suggestion state. The first entry shares the statement
                                        // row and each further entry gets its own row.
                                        if (_lancamentosExtratos.Where(x => x.Historico.ToUpper().Contains("COBRANCA") && x.Data == dataFiltro).Count() == 1)
                                        {
                                            List<MV_LancamentosBanco> _cobrancasSimples = _lancamentosBancosCaixa.Where(x => x.Cobranca > 0 && x.Data == dataFiltro).ToList();
                                            int countCobrancasSimples = 0;
                                            foreach (MV_LancamentosBanco lancamentosBanco in _cobrancasSimples)
                                            {
                                                if (countCobrancasSimples > 0)
                                                    _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                                                _consultaConciliacaoBancaria.CodLancamentoBanco = lancamentosBanco.Cod;
                                                _consultaConciliacaoBancaria.DataLancamentoBanco = lancamentosBanco.Data;
                                                _consultaConciliacaoBancaria.HistoricoLancamentoBanco = lancamentosBanco.Historico;
                                                _consultaConciliacaoBancaria.DocumentoLancamentoBanco = lancamentosBanco.Documento;
                                                _consultaConciliacaoBancaria.CodPlanoContasLancamentoBanco = lancamentosBanco.CodPlanoContas;
                                                _consultaConciliacaoBancaria.PlanoContasLancamentoBanco = lancamentosBanco.PlanoContas;
                                                _consultaConciliacaoBancaria.ValorLancamentoBanco = FormatHelper.Valor(lancamentosBanco.Valor);
                                                _consultaConciliacaoBancaria.ConciliacaoAutomatica = "1";
                                                _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                                saldoSaidaEntradaBanco += lancamentosBanco.Valor;
                                                countCobrancasSimples++;
                                            }

                                            // Marks that collection entries were used, so the
                                            // bank-only pass leaves the rest of the day's
                                            // collection entries out.
                                            if (countCobrancasSimples > 0)
                                                existeCobraca = true;

                                        }
                                        else
                                        {
                                            // With several COBRANCA lines, free collection entries
                                            // are grouped by CodTitulo, and a group is attached
                                            // only when its sum equals this line's value. Example:
                                            // a line of 300 against entries of title 5 worth 100
                                            // and 200 attaches both.
                                            List<MV_LancamentosBanco> _cobrancasSimplesViaBanco = _lancamentosBancosCaixa.Where(x => x.Cobranca > 0 && x.Data == dataFiltro && x.CodFinanceiroBancosCaixaExtratos == 0 && x.Recomendado == 0).ToList();
                                            List<MV_LancamentosBanco> _cobrancasSimplesViaBancoAgrupadas = new List<MV_LancamentosBanco>();
                                            int countCobrancasSimples = 0;

                                            foreach (MV_LancamentosBanco item in _cobrancasSimplesViaBanco)
                                            {
                                                _cobrancasSimplesViaBancoAgrupadas = _cobrancasSimplesViaBanco.Where(x => x.CodTitulo == item.CodTitulo).ToList();
                                                decimal cobrancaAgrupadaTotal = _cobrancasSimplesViaBancoAgrupadas.Select(x => x.Valor).Sum();
                                                // The statement value is read back from its
                                                // formatted text, so this comparison is only as
                                                // exact as the output of FormatHelper.Valor.
                                                if (ConversorHelper.Decimal(_consultaConciliacaoBancaria.ValorLancamentoExtrato) == cobrancaAgrupadaTotal)
                                                {
                                                    // Skips entries already on a row, so the same group
                                                    // is not attached again when the loop reaches its
                                                    // other members.
                                                    if (_auxiliarConciliacaoBancaria.Where(x => x.CodLancamentoBanco == item.Cod).Count() == 0)
                                                    {
                                                        // Only the first attached entry shares the statement
                                                        // row. Later entries get fresh bank-only rows.
                                                        if (countCobrancasSimples > 0)
                                                            _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                                                        _consultaConciliacaoBancaria.CodLancamentoBanco = item.Cod;
                                                        _consultaConciliacaoBancaria.DataLancamentoBanco = item.Data;
                                                        _consultaConciliacaoBancaria.HistoricoLancamentoBanco = item.Historico;
                                                        _consultaConciliacaoBancaria.DocumentoLancamentoBanco = item.Documento;
                                                        _consultaConciliacaoBancaria.CodPlanoContasLancamentoBanco = item.CodPlanoContas;
                                                        _consultaConciliacaoBancaria.PlanoContasLancamentoBanco = item.PlanoContas;
                                                        _consultaConciliacaoBancaria.ValorLancamentoBanco = FormatHelper.Valor(item.Valor);
                                                        _consultaConciliacaoBancaria.ConciliacaoAutomatica = "1";
                                                        _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                                        saldoSaidaEntradaBanco += item.Valor;
                                                        countCobrancasSimples++;
                                                    }
                                                }
                                            }

                                            if (countCobrancasSimples > 0)
                                                existeCobraca = true;
                                            else
                                            {
                                                // When no group matched, the statement row is still
                                                // added and flagged automatic, and
                                                // existeCobracaBanco lets the bank-only pass show
                                                // the collection entries afterwards.
                                                _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                                _consultaConciliacaoBancaria.ConciliacaoAutomatica = "1";
                                                existeCobracaBanco = true;
                                            }
                                        }
                                    }
                                    else
                                        _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                                }
                            }
                        }   
                    }
                }
                // Bank entries of the day that are neither linked to a statement nor suggested
                // become bank-only rows, unless a row already shows them.
                _lancamentosBancosCaixaExtratosCombinar = _lancamentosBancosCaixa.Where(x => x.Data == dataFiltro && x.CodFinanceiroBancosCaixaExtratos == 0 && x.Recomendado == 0).ToList();
                for (int i = 0; i < _lancamentosBancosCaixaExtratosCombinar.Count; i++)
                {
                    // Under PulsarPay, an entry whose nonzero transaction ID and value match any loaded
                    // statement line is left out, since that pairing is made by ID on the
                    // statement side.
                    if (tipoIntermediador == TipoDeIntermediadorPagamento.PulsarPay && _lancamentosBancosCaixaExtratosCombinar[i].IntermediadorPagamentoIDTransacao > 0 && _lancamentosExtratos.Where(x => x.IntermediadorPagamentoIDTransacao == _lancamentosBancosCaixaExtratosCombinar[i].IntermediadorPagamentoIDTransacao && x.Valor == _lancamentosBancosCaixaExtratosCombinar[i].Valor).Count() > 0) { }
                    else if (((_lancamentosBancosCaixaExtratosCombinar[i].Cobranca == 0 || !existeCobraca) || existeCobracaBanco) && _auxiliarConciliacaoBancaria.Where(x => x.CodLancamentoBanco == _lancamentosBancosCaixaExtratosCombinar[i].Cod).Count() <= 0)
                    {
                        // Reached only for entries not already on a row. A collection entry gets
                        // here only when no collection group was attached this day or grouping
                        // found no match.
                        _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                        _consultaConciliacaoBancaria.CodLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[i].Cod;
                        _consultaConciliacaoBancaria.DataLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[i].Data;
                        _consultaConciliacaoBancaria.HistoricoLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[i].Historico;
                        _consultaConciliacaoBancaria.DocumentoLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[i].Documento;
                        _consultaConciliacaoBancaria.CodPlanoContasLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[i].CodPlanoContas;
                        _consultaConciliacaoBancaria.PlanoContasLancamentoBanco = _lancamentosBancosCaixaExtratosCombinar[i].PlanoContas;
                        _consultaConciliacaoBancaria.ValorLancamentoBanco = FormatHelper.Valor(_lancamentosBancosCaixaExtratosCombinar[i].Valor);

                        // Collection entries are flagged automatic when the day's collection
                        // totals agree, which gives them the Conciliado status later.
                        if (_lancamentosBancosCaixaExtratosCombinar[i].Cobranca > 0 && somaCobrancaBanco == somaCobrancaExtrato)
                            _consultaConciliacaoBancaria.ConciliacaoAutomatica = "1";

                        _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);
                        saldoSaidaEntradaBanco += _lancamentosBancosCaixaExtratosCombinar[i].Valor;
                    }

                        
                }
                // Daily balance row. Both sides carry the day totals as formatted text under a
                // history built with the formatted day, and SaldoDia marks the row for the status
                // step.
                _consultaConciliacaoBancaria = new MV_ConsultaConciliacaoBancaria();
                _consultaConciliacaoBancaria.HistoricoLancamentoExtrato = "Saldo do Dia " + dataFiltro.Data();
                _consultaConciliacaoBancaria.DocumentoLancamentoExtrato = string.Empty;
                _consultaConciliacaoBancaria.ValorLancamentoExtrato = FormatHelper.Valor(saldoSaidaEntrada);
                _consultaConciliacaoBancaria.HistoricoLancamentoBanco = "Saldo do Dia " + dataFiltro.Data();
                _consultaConciliacaoBancaria.DocumentoLancamentoBanco = string.Empty;
                _consultaConciliacaoBancaria.CodPlanoContasLancamentoBanco = 0;
                _consultaConciliacaoBancaria.PlanoContasLancamentoBanco = string.Empty;
                _consultaConciliacaoBancaria.ValorLancamentoBanco = FormatHelper.Valor(saldoSaidaEntradaBanco);
                _consultaConciliacaoBancaria.SaldoDia = "S";
                _auxiliarConciliacaoBancaria.Add(_consultaConciliacaoBancaria);

                // Advance one day; the loop ends after DataFinal has been processed.
                dataFiltro = dataFiltro.AddDays(1);
            }
            while (dataFiltro <= _filtrosConciliacaoBancaria.DataFinal);

            // Status pass over all rows, run after every day is built.
            foreach (var item in _auxiliarConciliacaoBancaria)
            {
                if (!string.IsNullOrEmpty(item.SaldoDia))
                {
                    // Balance rows compare the formatted totals as strings, and equal text means
                    // the day balances.
                    if (item.ValorLancamentoBanco == item.ValorLancamentoExtrato)
                        item.SituacaoLancamento = SituacaoLancamento.SaldoDiaIgual;
                    else
                        item.SituacaoLancamento = SituacaoLancamento.SaldoDiaDiferente;
                }
                else
                {
                     // Precedence: linked or automatic first, then suggestion, then ignored,
                     // otherwise not reconciled. Example: an ignored statement line that also
                     // received a suggestion is shown as Recomendacao.
                     if (!string.IsNullOrEmpty(item.CodExtrato) || !string.IsNullOrEmpty(item.ConciliacaoAutomatica))
                        item.SituacaoLancamento = SituacaoLancamento.Conciliado;
                     else if (!string.IsNullOrEmpty(item.Recomendacao))
                        item.SituacaoLancamento = SituacaoLancamento.Recomendacao;
                     else if (item.Ignorado)
                        item.SituacaoLancamento = SituacaoLancamento.Ignorado;
                     else 
                        item.SituacaoLancamento = SituacaoLancamento.NaoConciliado;

                }
            }

            // The list is published only at the end, so the field keeps the previous result until
            // the new one is complete.
            _consultaConciliacaoBancarias = _auxiliarConciliacaoBancaria;
        }

        /// <summary>
        /// Intermediary type of the filtered bank. A null column maps to NaoUtiliza, and a bank
        /// code with no row yields the enum's default value.
        /// </summary>
        private TipoDeIntermediadorPagamento PesquisarTipoDeIntermediadorPagamento()
        {
            return _db.TAB_Bancos.Where(b => b.Cod == _filtrosConciliacaoBancaria.CodBancos)
                .Select(b => b.IntermediadorPagamento ?? TipoDeIntermediadorPagamento.NaoUtiliza)
                .FirstOrDefault();
        }

        /// <summary>
        /// Statement lines of the bank within the inclusive date range, ordered by date. Nullable
        /// columns become MinValue, 0 or false, so the pairing code compares them without null
        /// checks.
        /// </summary>
        private List<MV_LancamentosExtrato> CarregarLancamentosExtratos()
        {
            return _db.TAB_FinanceiroBancosCaixaExtratos
                .Where(fbce => fbce.CodBancos == _filtrosConciliacaoBancaria.CodBancos && fbce.Data >= _filtrosConciliacaoBancaria.DataInicial && fbce.Data <= _filtrosConciliacaoBancaria.DataFinal)
                .OrderBy(fbce => fbce.Data)
                .Select(fbce => new MV_LancamentosExtrato() {
                    Cod = fbce.Cod,
                    Data = fbce.Data ?? DateTime.MinValue,
                    Documento = fbce.Documento,
                    Historico = fbce.Historico,
                    IntermediadorPagamentoIDTransacao = fbce.IntermediadorPagamentoIDTransacao ?? 0,
                    Valor = fbce.Valor ?? 0,
                    IgnorarLancamentosAutomaticos = fbce.IgnorarLancamentosAutomaticos ?? false
                })
                .ToList();
        }

        /// <summary>
        /// Reconciliation links for the given statement codes. Contains on the list becomes an IN
        /// filter in the query, and an empty list yields no links.
        /// </summary>
        private List<MV_ConciliacaoBancaria> CarregarConciliacoesBancarias(List<int> codExtratos)
        {
            return _db.TAB_FinanceiroBancosCaixaExtratosConciliacao
                .Where(cb => codExtratos.Contains(cb.CodFinanceiroBancosCaixaExtratos))
                .Select(cb => new MV_ConciliacaoBancaria() { CodFinanceiroBancosCaixa = cb.CodFinanceiroBancosCaixa, CodFinanceiroBancosCaixaExtratos = cb.CodFinanceiroBancosCaixaExtratos })
                .ToList();
        }


        /// <summary>
        /// Renders the report into the UpdatePanel given to the constructor.
        /// </summary>
        public void Gerar(FiltrosConciliacaoBancaria filtros)
        {
            GerarRelatorio(filtros).Gerar(_upp);
        }

        /// <summary>
        /// Returns the rendered report as bytes. Like Gerar, it reloads all data on every call.
        /// </summary>
        public byte[] GerarBytes(FiltrosConciliacaoBancaria filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        /// <summary>
        /// Loads the data before MontaFiltros runs and before the viewer is built, since both the
        /// data source and the filter subreport read the fields set here.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosConciliacaoBancaria filtros)
        {
            _filtrosConciliacaoBancaria = filtros;

            CarregarDados(filtros);
            MontaFiltros();

            // The data set name MV_ConsultaConciliacaoBancaria and the subreport name Filtro must
            // match the names in the report definitions. The company code selects the logo.
            var _reportViewer = new ReportViewer()
            {
                ReportDefinition = Rec_ConciliacaoBancaria.ConciliacaoBancaria,
                ReportDataSource =
                {
                        new ReportDataSource ("MV_ConsultaConciliacaoBancaria", _consultaConciliacaoBancarias)
                },
                SubreportDefinition =
                {
                        new SubreportDefinition("Filtro", Rec_Filtro.Filtro)
                },
                SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing),
                Width = 29.7m,
                OrientacaoImpressao = Jalritor.Util.OrientacaoImpressao.Paisagem,
                ModoImpressao = _filtrosConciliacaoBancaria.ModoImpressao,
                CodEmpresaLogo = _filtrosConciliacaoBancaria.CodEmpresas
            };

            return _reportViewer;
        }

        /// <summary>
        /// Called for each subreport during rendering. Only the Filtro subreport gets data, the
        /// list built by MontaFiltros.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", this._filtrosImpressao));
            }
        }

        /// <summary>
        /// Company and bank lines appear only for positive codes; the period line is always added.
        /// </summary>
        private void MontaFiltros()
        {
            this._filtrosImpressao = new List<Filtro>();

            if (_filtrosConciliacaoBancaria.CodEmpresas > 0)
                this._filtrosImpressao.Add(new Filtro("Empresa:", String.Format("{0} - {1}", _filtrosConciliacaoBancaria.CodEmpresas, _filtrosConciliacaoBancaria.Empresa)));

            if (_filtrosConciliacaoBancaria.CodBancos > 0)
                this._filtrosImpressao.Add(new Filtro("Banco:", String.Format("{0} - {1}", _filtrosConciliacaoBancaria.CodBancos, _filtrosConciliacaoBancaria.Banco)));

            this._filtrosImpressao.Add(new Filtro("Período:", String.Format("{0} a {1}", _filtrosConciliacaoBancaria.DataInicial.Data(), _filtrosConciliacaoBancaria.DataFinal.Data())));
        }
    }
}
