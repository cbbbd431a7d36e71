/*
 * Persists collection-return titles read from bank files and records bank occurrences for them.
 * Gravar removes duplicate titles and copies each into a new
 * TAB_FinanceiroTitulosCobrancasRetornos entity, keeping only those that pass validation. It then
 * adds them, writes import audit summaries and saves in one call. GravarOcorrencias builds a
 * lookup query per title against TAB_FinanceiroOcorrencias, inserts an occurrence only when no
 * matching row is found, and saves once at the end. Both methods share the context passed to the
 * constructor, or a new one when it is null.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Boleto;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos
{
    public class GravarTitulos
    {
        private DataBaseEntities _db;

        public GravarTitulos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(List<MV_Titulos> titulos, string origem)
        {
            if (titulos.Any())
            {
                var lstTabRetornos = new List<TAB_FinanceiroTitulosCobrancasRetornos>();
                TAB_FinanceiroTitulosCobrancasRetornos tabRetorno = null;

                // Titles equal in bank, NossoNumero, Numero, both occurrence codes, TipoRetorno,
                // Valor and ValorTarifa collapse to the first one, so the same line read twice
                // yields one entity. The reassigned list is also the total reported in the audit
                // text.
                titulos = titulos.GroupBy(tit => new { tit.CodBancos, tit.NossoNumero, tit.Numero, tit.OcorrenciaCodigoRetorno, tit.OcorrenciaCodigoMotivo, tit.TipoRetorno, tit.Valor, tit.ValorTarifa })
                    .Select(g => g.First()).ToList();

                foreach (Boleto.Cobranca.Retorno.Entidades.MV_Titulos titulo in titulos)
                {
                    try
                    {
                        tabRetorno = new TAB_FinanceiroTitulosCobrancasRetornos();
                        tabRetorno.Baixa = titulo.Baixa;
                        tabRetorno.CodBancos = titulo.CodBancos;
                        tabRetorno.CodFinanceiroTitulos = titulo.CodFinanceiroTitulos;
                        tabRetorno.Cliente = titulo.Cliente;
                        tabRetorno.DataCredito = titulo.DataCredito;
                        tabRetorno.DataEmissao = titulo.DataEmissao;
                        tabRetorno.DataOcorrencia = titulo.DataOcorrencia;
                        tabRetorno.DataPagamento = titulo.DataPagamento;
                        tabRetorno.DataPagamentoBoleto = titulo.DataPagamentoBoleto;
                        tabRetorno.DataTarifa = titulo.DataTarifa;
                        tabRetorno.DataVencimento = titulo.DataVencimento;
                        tabRetorno.Desconto = titulo.Desconto;
                        tabRetorno.IDGuid = titulo.IDGuid;
                        tabRetorno.IDTransacaoPix = titulo.IDTransacaoPix;
                        tabRetorno.IntermediadorPagamentoIDTransacao = titulo.IntermediadorPagamentoIDTransacao;
                        tabRetorno.Juros = titulo.Juros;
                        tabRetorno.Layout = titulo.Layout;
                        tabRetorno.Multa = titulo.Multa;
                        tabRetorno.NomeArquivo = titulo.NomeArquivo;
                        tabRetorno.NossoNumero = titulo.NossoNumero;
                        tabRetorno.Numero = titulo.Numero;
                        tabRetorno.NumeroBancoArquivo = titulo.NumeroBancoArquivo;
                        tabRetorno.OcorrenciaCodigoRetorno = titulo.OcorrenciaCodigoRetorno;
                        tabRetorno.OcorrenciaCodigoMotivo = titulo.OcorrenciaCodigoMotivo;
                        tabRetorno.Tarifa = titulo.Tarifa;
                        tabRetorno.TipoRetorno = titulo.TipoRetorno;
                        tabRetorno.Valor = titulo.Valor;
                        tabRetorno.ValorPago = titulo.ValorPago;
                        tabRetorno.ValorRecebido = titulo.ValorRecebido;
                        tabRetorno.ValorRecebidoTitulo = titulo.ValorRecebidoTitulo;
                        tabRetorno.ValorTarifa = titulo.ValorTarifa;
                        tabRetorno.ValorTitulo = titulo.ValorTitulo;

                        // A RegraDeNegocioException here leaves this title out and the loop moves
                        // on, because the entity is added to the list only after validation
                        // passes. Other exception types propagate.
                        tabRetorno.Validar(TipoDeValidacao.Gravacao, _db);
                        lstTabRetornos.Add(tabRetorno);
                    }
                    catch (RegraDeNegocioException)
                    { }
                }

                // When the input is empty or every title was rejected, nothing is added, audited
                // or saved.
                if (lstTabRetornos.Count > 0)
                {
                    _db.TAB_FinanceiroTitulosCobrancasRetornos.AddRange(lstTabRetornos);

                    var totalRegistros = titulos.Count;
                    var complemento = string.Empty;

                    // Split by layout: Mvt201 records are summarized per bank, all others per
                    // bank, IDGuid and file name.
                    var lstSemAcessoOutroPortal = lstTabRetornos.Where(x => x.Layout != Layout.Mvt201).ToList();
                    var lstComAcessoOutroPortal = lstTabRetornos.Except(lstSemAcessoOutroPortal).ToList();

                    // The note is added when a non-empty group is smaller than the deduplicated
                    // total. Example: with 10 titles, 7 accepted and none Mvt201, the other group
                    // has 7 and 7 != 10, so the audit text says fewer records were imported.
                    if ((lstSemAcessoOutroPortal.Count > 0 && lstSemAcessoOutroPortal.Count != totalRegistros) || (lstComAcessoOutroPortal.Count > 0 && lstComAcessoOutroPortal.Count != totalRegistros))
                        complemento = " Importado menos registros por já existirem registros iguais para estes títulos importados por outro arquivo.";


                    var lstResumoBancos = lstComAcessoOutroPortal.GroupBy(cob => new { cob.CodBancos }).Select(g => new { g.Key.CodBancos, QuantidadeRegistros = g.Count() }).ToList();
                    // Banco is the description from the TAB_Bancos navigation of the group's first
                    // record.
                    var lstResumoArquivos = lstSemAcessoOutroPortal.GroupBy(cob => new { cob.CodBancos, cob.IDGuid, cob.NomeArquivo }).Select(g => new { g.Key.CodBancos, Banco = g.FirstOrDefault().TAB_Bancos.Descricao, g.Key.IDGuid, g.Key.NomeArquivo, QuantidadeRegistros = g.Count() }).ToList();

                    // Total Registros reports the deduplicated title count, and Gravados the count
                    // stored for this group.
                    foreach (var resumo in lstResumoBancos)
                        new Auditoria(_db).Gravar(Auditoria.Acao.Sistema, string.Format("Importou registros de retorno de cobrança de bancos [{0}] - Origem: {1}, Total Registros: {2}, Gravados: {3}.{4}", resumo.CodBancos, origem, titulos.Count, resumo.QuantidadeRegistros, complemento), "Arquivo", resumo.CodBancos.ToString());

                    foreach (var resumoArquivo in lstResumoArquivos)
                        new Auditoria(_db).Gravar(Auditoria.Acao.Sistema, string.Format("Importou arquivo de retorno de cobrança [{0}] de bancos [{1} - {2}] - Origem: {3}, Total Registros: {4}, Gravados: {5}.{6}", resumoArquivo.NomeArquivo ?? resumoArquivo.IDGuid.ToString(), resumoArquivo.CodBancos, resumoArquivo.Banco, origem, titulos.Count, resumoArquivo.QuantidadeRegistros, complemento), "Arquivo", resumoArquivo.CodBancos.ToString());

                    // One SaveChanges stores all accepted records together with whatever else is
                    // pending in _db.
                    _db.SaveChanges();
                }
            }
        }

        public void GravarOcorrencias(TAB_Bancos tabBancos, List<Boleto.Cobranca.Retorno.Entidades.MV_Titulos> titulos)
        {
            var queryExistentes = new System.Text.StringBuilder();
            var dataOcorrencia = string.Empty;
            bool gravouOcorrencia = false;
            var ocorrenciaCodigoRetorno = string.Empty;

            foreach (Boleto.Cobranca.Retorno.Entidades.MV_Titulos titulo in titulos)
            {
                // The occurrence description is computed per title with the bank's NumeroBanco, or
                // 0 when it is null. It is also the value compared in the lookup below.
                ocorrenciaCodigoRetorno = ((Jalritor.Boleto.Cobranca.UtilBoleto.FuncoesHelper.DescricaoMovimentoRetorno(titulo.OcorrenciaCodigoRetorno, titulo.OcorrenciaCodigoMotivo, tabBancos.NumeroBanco.GetValueOrDefault(), titulo.Layout, "")));

                queryExistentes.Clear();
                queryExistentes.AppendLine(" Select oc.Cod ");
                queryExistentes.AppendLine(" From TAB_FinanceiroOcorrencias oc ");
                queryExistentes.AppendLine(string.Format(" Where oc.CodBancos = {0} ", tabBancos.Cod));
                dataOcorrencia = Evvavex.Util.ConversorHelper.String(titulo.DataOcorrencia);
                // The date filter is added only when the converted date is non-blank and not one
                // of the placeholder forms; otherwise any date matches. The dd/MM/yyyy text pairs
                // with SQL Server convert style 103, which reads day/month/year.
                if (!string.IsNullOrWhiteSpace(dataOcorrencia) && (dataOcorrencia != "00/00/0000" && dataOcorrencia != "00/00/00" && dataOcorrencia != "/  /"))
                    queryExistentes.AppendLine("    And oc.Data = convert(datetime,'" + Evvavex.Util.ConversorHelper.Date(dataOcorrencia).ToString("dd/MM/yyyy") + "', 103) ");
                // Single quotes are doubled so the value fits inside the SQL literal. A null
                // NossoNumero concatenates as an empty string, giving ''.
                queryExistentes.AppendLine("    And oc.NossoNumero = '" + titulo.NossoNumero?.Replace("'", "''") + "' ");
                queryExistentes.AppendLine("    And oc.Ocorrencia = '" + ocorrenciaCodigoRetorno?.Replace("'", "''") + "' ");

                // A result that converts to 0 is taken as no existing occurrence for this bank,
                // date, NossoNumero and description.
                if (Evvavex.Util.ConversorHelper.Int(_db.PegaCampo("", "Cod", "", "", "Cod", queryExistentes.ToString())) == 0)
                {
                    // The description is cut to its first 100 characters before storing, and the
                    // date goes through the same converter used for the lookup text.
                    new GravarFinanceiroOcorrencias(_db)
                        .Gravar(new MV_FinanceiroOcorrencias() { CodBancos = tabBancos.Cod, NossoNumero = titulo.NossoNumero, Data = Evvavex.Util.ConversorHelper.Date(titulo.DataOcorrencia), Ocorrencia = Evvavex.Util.TextoHelper.Substring(ocorrenciaCodigoRetorno, 0, 100), CodFinanceiroTitulos = titulo.CodFinanceiroTitulos }, false);

                    gravouOcorrencia = true;
                }
            }

            // Saves once, and only when at least one occurrence was queued in the loop.
            if (gravouOcorrencia)
                _db.SaveChanges();
        }
    }
}
