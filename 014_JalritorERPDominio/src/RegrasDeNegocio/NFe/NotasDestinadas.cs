/*
 * Fetches the documents the tax authority's distribution service holds for one company, stores
 * them as addressed invoices and lets a stored invoice's status be changed. ConsultarPorNFeID asks
 * for a single invoice key, while Consultar pages through the service by NSU until the returned
 * last NSU reaches the returned maximum. Both read the company's environment, CNPJ, state code and
 * certificate password through RetornaDadosEmpresa, build an Entidade.DistribuicaoDFe request,
 * call BuscarDocumentos, and pass each returned item to GravarNotasDestinadas. The company code
 * and the shared _db context are the state these methods share.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Transactions;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Entidade = Jalritor.NF_e.Entidade;
using Entidades = Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NFe
{
    public class NotasDestinadas
    {
        /// <summary>
        /// Flat projection of the company row joined with its city, so a request can be built
        /// without loading the full entities.
        /// </summary>
        private class DadosEmpresa
        {
            public string SenhaCertificado { get; set; }
            public byte TipoAmbienteNFE { get; set; }
            public string CNPJ { get; set; }
            public int CodEstadoIBGE { get; set; }
            /// <summary>
            /// Null is not sent as a number. In Consultar, null &gt;= 0 is false, so the request
            /// goes out with an empty NSU.
            /// </summary>
            public int? UltimoNSUConsultaNotasDestinadas { get; set; }
            public DateTime? DataUltimaConsultaNotasDestinadas { get; set; }
            /// <summary>
            /// Consultar stores this when the service answers with the 656 rejection, and refuses
            /// to query again for 61 minutes after it.
            /// </summary>
            public DateTime? DataHoraUltimoConsumoIndevido { get; set; }
        }

        /// <summary>
        /// Consultar replaces this context on every loop pass. Any method called after Consultar
        /// works on the last context that Consultar created.
        /// </summary>
        private DataBaseEntities _db { get; set; }
        private int _codEmpresas { get; set; }


        /// <summary>
        /// When a context is passed in, all saves here go through it and become part of the
        /// caller's unit of work. Otherwise the class creates its own context.
        /// </summary>
        public NotasDestinadas(int codEmpresas, DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities(); else _db = db;

            _codEmpresas = codEmpresas;
        }

        /// <summary>
        /// The join needs both the company and its city to exist. If either is missing,
        /// FirstOrDefault yields null before the environment check runs.
        /// </summary>
        private DadosEmpresa RetornaDadosEmpresa()
        {
            var dadosEmpresa = _db.TAB_Empresas.Join(_db.TAB_Cidades, emp => emp.CodCidades, cid => cid.Cod, (emp, cid) => new { emp, cid })
                                     .Where(h => h.emp.Cod == _codEmpresas)
                                     .Select(x => new DadosEmpresa
                                     {
                                         SenhaCertificado = x.emp.SenhaCertificadoDigital,
                                         TipoAmbienteNFE = x.emp.TipoAmbienteNFE ?? 0,
                                         CNPJ = x.emp.CNPJ,
                                         CodEstadoIBGE = x.cid.CodEstadoIBGE ?? 0,
                                         UltimoNSUConsultaNotasDestinadas = x.emp.UltimoNSUConsultaNotasDestinadas,
                                         DataUltimaConsultaNotasDestinadas = x.emp.DataUltimaConsultaNotasDestinadas,
                                         DataHoraUltimoConsumoIndevido = x.emp.DataHoraUltimoConsumoIndevido
                                     }).FirstOrDefault();

            // A null environment was mapped to 0 in the projection, so an unconfigured company
            // stops here with a warning.
            if (dadosEmpresa.TipoAmbienteNFE == 0)
                throw new RegraDeNegocioException("Não foi possível concluir a consulta, Tipo de ambiente não configurado! Verifique.").asWarning();

            return dadosEmpresa;
        }

        /// <summary>
        /// Downloads one invoice by its access key. The returned value is the CaminhoArquivo set by
        /// BuscarDocumentos.
        /// </summary>
        public string ConsultarPorNFeID(string nfeID)
        {
            var dadosEmpresa = RetornaDadosEmpresa();

            Entidade.DistribuicaoDFe distribuicaoDFe = new Entidade.DistribuicaoDFe();
            distribuicaoDFe.Ambiente = ConversorHelper.Int(dadosEmpresa.TipoAmbienteNFE);
            distribuicaoDFe.CNPJ = dadosEmpresa.CNPJ;
            distribuicaoDFe.CodUF = ConversorHelper.Int(dadosEmpresa.CodEstadoIBGE);
            distribuicaoDFe.chaveNFDownload = nfeID;

            var certificado = CertificadoDigitalHelper.Retorna(_codEmpresas, dadosEmpresa.SenhaCertificado, true, false);

            var ler = new Jalritor.NF_e.DistribuicaoDFe();
            ler.BuscarDocumentos(distribuicaoDFe, certificado);
            // Status 137 gets a message asking the user to retry later. Any other error text is
            // passed on as is.
            if (!string.IsNullOrEmpty(distribuicaoDFe.MsgErro))
            {
                if (distribuicaoDFe.CStat == "137")
                    throw new RegraDeNegocioException("Documento ainda não está disponível no webservice da Receita Federal. Tente novamente mais tarde.").asWarning();
                else
                    throw new RegraDeNegocioException(distribuicaoDFe.MsgErro).asWarning();
            }

            // Only the first returned item is stored. With an empty list nothing is saved, but the
            // file path is still returned.
            if (distribuicaoDFe.ListaItens.Count > 0)
            {
                Entidades.MV_NotasDestinadas notaDestinada = new Entidades.MV_NotasDestinadas
                {
                    CodEmpresas = _codEmpresas,
                    DataEmissao = ConversorHelper.Date(distribuicaoDFe.ListaItens[0].DataHoraEmissao),
                    Emitente = distribuicaoDFe.ListaItens[0].Emit_NomeRazaoSocial,
                    EmitenteCNPJ = distribuicaoDFe.ListaItens[0].Emit_CNPJCPF,
                    Numero = ConversorHelper.Int(distribuicaoDFe.ListaItens[0].NumeroNFe),
                    ValorTotal = ConversorHelper.Decimal(distribuicaoDFe.ListaItens[0].ValorTotal),
                    NFeID = distribuicaoDFe.ListaItens[0].ChaveNFeId,
                    Situacao = distribuicaoDFe.ListaItens[0].Situacao,
                    XMLNFe = distribuicaoDFe.ListaItens[0].XMLNFe,
                    StatusDocumento = StatusDocumento.Normal
                };
                var gravarNotasDestinadas = new Nota.NotasDestinadas.GravarNotasDestinadas(_db);
                gravarNotasDestinadas.Gravar(notaDestinada, true);
            }

            return distribuicaoDFe.CaminhoArquivo;
        }

        public void Consultar()
        {
            try
            {
                //Busca TODAS as NFes
                int ultNSU = _db.TAB_Empresas.Where(x => x.Cod == _codEmpresas).Select(x => x.UltimoNSUConsultaNotasDestinadas).FirstOrDefault().GetValueOrDefault();
                // Starting one above the stored NSU makes the loop run at least once. For example,
                // stored 0 gives max 1, and if the service then returns last 120 and max 120, the
                // loop ends after that pass.
                int maxNSU = ultNSU + 1;

                while (ultNSU < maxNSU)
                {
                    //Para garantir que os dados não foram alterados. 
                    _db = new DataBaseEntities();

                    // The company data is re-read each pass, so the NSU and 656 timestamp saved in
                    // the previous pass drive this request.
                    var dadosEmpresa = RetornaDadosEmpresa();

                    //Tolerância de transmissão no SEFAZ, primeira consulta pode ser a SEM_RESTRICAO, assim evitamos o erro 656
                    if (dadosEmpresa.DataHoraUltimoConsumoIndevido != null && dadosEmpresa.DataHoraUltimoConsumoIndevido.Value.AddMinutes(61) > DateTime.Now)
                        return;

                    Entidade.DistribuicaoDFe distribuicaoDFe = new Entidade.DistribuicaoDFe();
                    distribuicaoDFe.Ambiente = ConversorHelper.Int(dadosEmpresa.TipoAmbienteNFE);
                    distribuicaoDFe.CNPJ = dadosEmpresa.CNPJ;
                    distribuicaoDFe.CodUF = ConversorHelper.Int(dadosEmpresa.CodEstadoIBGE);
                    if (dadosEmpresa.UltimoNSUConsultaNotasDestinadas >= 0)
                        distribuicaoDFe.NSU = dadosEmpresa.UltimoNSUConsultaNotasDestinadas.ToString();
                    else
                        distribuicaoDFe.NSU = string.Empty;

                    var certificado = CertificadoDigitalHelper.Retorna(_codEmpresas, dadosEmpresa.SenhaCertificado, true, false);
                    // Whether the exchanged XMLs are kept on disk is a global setting, not a
                    // per-company one.
                    distribuicaoDFe.SalvarXMLsConsulta = _db.ConfGeral.SalvarArquivosXMLsConsultaNotasDestinadas;

                    var ler = new Jalritor.NF_e.DistribuicaoDFe();
                    ler.BuscarDocumentos(distribuicaoDFe, certificado);

                    // A stub entity attached as Unchanged makes SaveChanges update only the
                    // properties flagged as modified, without loading the row first.
                    var empresa = new TAB_Empresas
                    {
                        Cod = _codEmpresas,
                        DataUltimaConsultaNotasDestinadas = DateTime.Now
                    };
                    _db.Entry(empresa).State = System.Data.Entity.EntityState.Unchanged;
                    _db.Entry(empresa).Property(x => x.DataUltimaConsultaNotasDestinadas).IsModified = true;
                    // The timestamp is set on a 656 rejection and cleared to null on any other
                    // answer, so one good query lifts the block.
                    empresa.DataHoraUltimoConsumoIndevido = distribuicaoDFe.MsgErro != null && distribuicaoDFe.MsgErro.Contains("Erro: 656 - Rejeicao: Consumo Indevido") ? (DateTime?)DateTime.Now : null;
                    _db.Entry(empresa).Property(x => x.DataHoraUltimoConsumoIndevido).IsModified = true;
                    // The stored NSU is overwritten only when the service returned one, which
                    // keeps progress from being reset to empty.
                    if (distribuicaoDFe.UltimoNSU != null)
                    {
                        empresa.UltimoNSUConsultaNotasDestinadas = ConversorHelper.Int(distribuicaoDFe.UltimoNSU);
                        _db.Entry(empresa).Property(x => x.UltimoNSUConsultaNotasDestinadas).IsModified = true;
                    }
                    // Saving happens before the error check, so the query date, NSU and 656
                    // timestamp are kept even when the next step throws.
                    _db.SaveChanges();

                    if (!string.IsNullOrEmpty(distribuicaoDFe.MsgErro))
                    {
                        // 656 (consumption block) and 137 (nothing found) are tolerated and let
                        // the pass finish. Any other error aborts the loop.
                        if (!distribuicaoDFe.MsgErro.Contains("Erro: 656 - Rejeicao: Consumo Indevido") && !distribuicaoDFe.MsgErro.Contains("Erro: 137 - Nenhum documento localizado"))
                            throw new RegraDeNegocioException(distribuicaoDFe.MsgErro).asWarning();
                    }

                    // Each item gets its own GravarNotasDestinadas built on the current pass's
                    // context.
                    foreach (Jalritor.NF_e.Entidade.DistribuicaoDFeItens item in distribuicaoDFe.ListaItens)
                    {
                        Entidades.MV_NotasDestinadas notaDestinada = new Entidades.MV_NotasDestinadas
                        {
                            CodEmpresas = _codEmpresas,
                            DataEmissao = ConversorHelper.Date(item.DataHoraEmissao),
                            Emitente = item.Emit_NomeRazaoSocial,
                            EmitenteCNPJ = item.Emit_CNPJCPF,
                            Numero = ConversorHelper.Int(item.NumeroNFe),
                            ValorTotal = ConversorHelper.Decimal(item.ValorTotal),
                            NFeID = item.ChaveNFeId,
                            Situacao = item.Situacao,
                            XMLNFe = item.XMLNFe,
                            StatusDocumento = StatusDocumento.Normal
                        };
                        var gravarNotasDestinadas = new Nota.NotasDestinadas.GravarNotasDestinadas(_db);
                        gravarNotasDestinadas.Gravar(notaDestinada, true);
                    }

                    // The service's answer sets the next bounds, and the loop stops once the last
                    // NSU is no longer below the maximum.
                    ultNSU = ConversorHelper.Int(distribuicaoDFe.UltimoNSU);
                    maxNSU = ConversorHelper.Int(distribuicaoDFe.MaximoNSU);

                    // A 2 second pause between requests spaces out the calls to the service.
                    System.Threading.Thread.Sleep(2000);
                }
            }
            catch (RegraDeNegocioException ex) { throw ex; }
        }

        /// <summary>
        /// Finds the first stored invoice with this key and saves the new status at once. A missing
        /// key raises a plain Exception, not a business-rule warning.
        /// </summary>
        public void EditarStatus(string nfeID, StatusDocumento statusDocumento)
        {
            TAB_NotasDestinadas nefeDestEncontrada = _db.TAB_NotasDestinadas.FirstOrDefault(x => x.NFeID == nfeID);

            if (nefeDestEncontrada != null)
            {
                nefeDestEncontrada.StatusDocumento = statusDocumento;
                _db.SaveChanges();
            }
            else
            {
                throw new Exception("Registro com NFeID '" + nfeID + "' não encontrado.");
            }
        }
    }
}
