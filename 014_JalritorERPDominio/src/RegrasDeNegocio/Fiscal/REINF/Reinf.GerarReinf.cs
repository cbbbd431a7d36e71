/*
 * Builds one EFD-Reinf event of the type named in filtros.Evento and fills it from the
 * contribuinte company row and from the notes, purchases or payments returned by the class's other
 * query methods. It then saves the event with GravarReinf, sends it through that event's sender
 * with the company's digital certificate, and records the protocol and any rejection motive. Each
 * branch keeps the same order: build, GravarReinf, EnviarEvento, AtualizaProtocoloLoteEnvio, then
 * AtualizarRetorno when Motivo is filled. A local counter i numbers the generated IDs, and the
 * first ID becomes the lot identifier. R2055 splits the purchases into batches of up to 50 and
 * sends one Reinf object per batch.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.EFDReinf;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Web.UI;
using Jalritor.Util.UI;
using System.Threading;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {
        /// <summary>
        /// Returns the header Reinf object. reinfEx is read only by the R9000 branch, which
        /// requires it. When filtros.Evento matches no branch, the returned object carries only the
        /// header fields and nothing is saved or sent.
        /// </summary>
        public EFDReinf.Entidade.Reinf GerarReinf(Entidades.Filtros filtros, ExclusaoEvento reinfEx = null)
        {
            // Validacoes runs outside the try, so a failure there reaches the caller without the
            // AtualizaProtocoloLoteEnvio call made in the catch below.
            Validacoes(filtros);
            EFDReinf.Entidade.Reinf reinf = null;
            // IdLote stays empty until the first GeraID call in the chosen branch. That first ID
            // becomes the lot identifier, and later IDs leave it unchanged.
            string IdLote = string.Empty;

            try
            {
                // i is incremented before every GeraID call. The first generated ID therefore uses
                // 1, the second 2, and so on across all items of the event, including every R2055
                // batch.
                var i = 0;
                // Only the first company whose Cod equals EmpresaContribuinte is used. A matching
                // row is required, because the following lines read its fields directly. A null
                // TipoAmbienteReinf is projected as 2.
                var empresaPasso = (from emp in _db.TAB_Empresas where emp.Cod == filtros.EmpresaContribuinte orderby emp.Cod select new { emp.Cod, emp.CNPJ, emp.CPF, emp.NumeroCAEPF, TipoAmbienteReinf = emp.TipoAmbienteReinf == null ? 2 : emp.TipoAmbienteReinf, emp.TipoPessoa, emp.Contador, emp.CPFContador, emp.TelefoneContador, emp.EmailContador, emp.ClassificacaoTributariaReinf, emp.ObrigatoriedadeECD, emp.DesoneracaoFolhaPagamentoReinf, emp.SituacaoPessoaJuridicaReinf, emp.MesAnoObrigatoriedadeReinf, SenhaCertificado = emp.SenhaCertificadoDigital, emp.UsarCertificadoMatrizReinf }).FirstOrDefault();
                reinf = new EFDReinf.Entidade.Reinf();
                reinf.VersaoLeiaute = "1";
                // UtilizarReinf2 set to true switches the layout version from "1" to "2"; null or
                // false keeps "1".
                if (_db.ConfGeral.UtilizarReinf2 == true)
                    reinf.VersaoLeiaute = "2";
                // Sends the environment read above, which is already 2 when the company has none
                // set.
                reinf.Evento_tipoAmbiente = empresaPasso.TipoAmbienteReinf ?? 2;
                reinf.Evento_processoEmissao = 1;
                // Dots are stripped from the configured version, so a version written as 1.2.3 is
                // sent as 123.
                reinf.Evento_versaoProcesso = _db.ConfGeral.VersaoAtual.Replace(".", "");
                // TipoPessoa true maps to inscription type 1 and the CNPJ; false or null maps to 2
                // and the CPF.
                reinf.Contribuinte_tipoInscricao = empresaPasso.TipoPessoa == true ? 1 : 2;
                if (reinf.Contribuinte_tipoInscricao == 1)
                {
                    // Only the first eight characters of the CNPJ are sent as the contribuinte
                    // number. The establishment fields in the later branches use the full CNPJ
                    // instead.
                    reinf.Contribuinte_nrInscricao = empresaPasso.CNPJ.Substring(0, 8);
                }
                else
                {
                    reinf.Contribuinte_nrInscricao = empresaPasso.CPF.ToString();
                }
                // Keeps the internal company code on the event object alongside the inscription
                // number.
                reinf.Contribuinte_CodEmpresas = filtros.EmpresaContribuinte;
                // The check runs after the header is filled but before any event branch, so an
                // environment configured as 0 stops every event type. The AttributeValidation
                // points the message at the CodEmpresas field.
                if (empresaPasso.TipoAmbienteReinf == 0)
                    throw new RegraDeNegocioException("Não configurado o ambiente do REINF(Produção ou Homologação)", new AttributeValidation("CodEmpresas", default(TypeNotificator), 0));

                // R1000 registers, removes or queries the contribuinte itself.
                // InformacaoContribuinte, converted to TipoInformacaoContribuinte, chooses which.
                if (filtros.Evento.Equals("R1000"))
                {
                    var tipo = filtros.InformacaoContribuinte.Int().RetornaEnum<TipoInformacaoContribuinte>();
                    reinf.DataInicial = FormatHelper.Data(FormatHelper.FormatData.DataPadrao).Date();
                    // The period is the year and month of DataInicial in yyyy-MM form. The same
                    // format is used by the other branches.
                    reinf.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", reinf.DataInicial);
                    CadastroContribuinte contribuinte = new CadastroContribuinte();

                    // MesAnoObrigatoriedadeReinf is required here because iniValid below is cut
                    // from it.
                    if (string.IsNullOrEmpty(empresaPasso.MesAnoObrigatoriedadeReinf))
                    {
                        throw new RegraDeNegocioException("Não foi informado o mês e ano da obrigatoriedade Reinf no Cadastro de Empresas", new AttributeValidation("MesAnoObrigatoriedadeReinf", default(TypeNotificator), 0));
                    }
                    i++;
                    // This is the only ID in an R1000 lot, so it also becomes IdLote.
                    contribuinte.ID = GeraID(i, reinf);

                    if (string.IsNullOrWhiteSpace(IdLote))
                    {
                        IdLote = contribuinte.ID;
                    }

                    // The stored value is read as MMYYYY: Substring(2) gives the year and
                    // Substring(0, 2) the month, so MMYYYY becomes YYYY-MM. A value shorter than
                    // two characters makes Substring throw.
                    contribuinte.iniValid = string.Format("{0}-{1}", empresaPasso.MesAnoObrigatoriedadeReinf.Substring(2), empresaPasso.MesAnoObrigatoriedadeReinf.Substring(0, 2));
                    contribuinte.fimValid = string.Empty;
                    // Removing the contribuinte sends classification "00" and replaces the version
                    // string with the marker "RemoverContribuinte". Every other choice sends the
                    // company's classification converted to an integer and back to text.
                    if (tipo == TipoInformacaoContribuinte.RemoverContribuinte)
                    {
                        contribuinte.classificacaoTributaria = "00";
                        reinf.Evento_versaoProcesso = "RemoverContribuinte";
                    }
                    else
                    {
                        contribuinte.classificacaoTributaria = ConversorHelper.Int(empresaPasso.ClassificacaoTributariaReinf).ToString();
                    }

                    contribuinte.indicativoEscrituracao = ConversorHelper.Int(empresaPasso.ObrigatoriedadeECD);
                    contribuinte.indicativoDesoneracao = ConversorHelper.Int(empresaPasso.DesoneracaoFolhaPagamentoReinf);
                    // The fine-exemption agreement indicator is always sent as 0, whatever the
                    // company row holds.
                    contribuinte.indicativoAcordoIsencaoMulta = 0;
                    contribuinte.indicativoSituacaoPJ = ConversorHelper.Int(empresaPasso.SituacaoPessoaJuridicaReinf);
                    contribuinte.Contato_nomeContato = empresaPasso.Contador;
                    contribuinte.Contato_cpfContato = empresaPasso.CPFContador;
                    // Only digits are kept, and the same phone feeds both the fixed and the mobile
                    // contact fields.
                    contribuinte.Contato_foneFixo = TextoHelper.SomenteNumeros(empresaPasso.TelefoneContador);
                    contribuinte.Contato_foneCelular = TextoHelper.SomenteNumeros(empresaPasso.TelefoneContador);
                    contribuinte.Contato_email = empresaPasso.EmailContador;

                    EFDReinf.SoftwareHouse softwareHouse = new EFDReinf.SoftwareHouse();
                    // The first entry of the loaded software-house list supplies every Software_
                    // field, so the list must hold at least one entry.
                    var softwareHousePasso = softwareHouse.CarregaSoftwareHouses();

                    contribuinte.Software_cnpjSoftwareHouse = softwareHousePasso[0].CNPJ;
                    contribuinte.Software_nomeRazao = softwareHousePasso[0].Razao;
                    contribuinte.Software_nomeContato = softwareHousePasso[0].Contato;
                    contribuinte.Software_telefone = TextoHelper.SomenteNumeros(softwareHousePasso[0].Telefone);
                    contribuinte.Software_email = softwareHousePasso[0].Email;

                    reinf.ListaContribuinte.Add(contribuinte);
                    reinf.IdLote = IdLote;
                    // GravarReinf is called before EnviarEvento, here and in every other branch,
                    // with IdLote already set on the object.
                    GravarReinf(reinf);

                    // consultarLote is true only for ConsultarContribuinte and is passed to the
                    // sender along with the event.
                    var consultarLote = (tipo == TipoInformacaoContribuinte.ConsultarContribuinte) ? true : false;
                    InfoContribuinte infoContribuinte = new InfoContribuinte();
                    // The certificate comes from CertificadoDigitalHelper.Retorna with the company
                    // code, its stored password and the flag choosing the matrix company's
                    // certificate. Every branch obtains it the same way.
                    infoContribuinte.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf), consultarLote);

                    // After sending, AtualizaProtocoloLoteEnvio is called with the object as the
                    // sender left it. AtualizarRetorno follows only when a Motivo was set, and its
                    // second argument is the negation of ManterRegistroRejeicao.
                    AtualizaProtocoloLoteEnvio(reinf, true);
                    if (!string.IsNullOrWhiteSpace(reinf.Motivo))
                    {
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }

                // R2010 reports services taken. Notes come from RetornaNotasServicosTomados, the
                // company is the taker identified by its full CNPJ, and each supplier CNPJ with an
                // INSS rate becomes a Prestadores entry.
                if (filtros.Evento.Equals("R2010"))
                {
                    Documentos documento = new Documentos();
                    // DataInicial passes through its string form into ConversorHelper.Date, and
                    // the period is then taken from the parsed date.
                    reinf.DataInicial = ConversorHelper.Date(filtros.DataInicial.ToString());
                    reinf.Evento_indicativoRetificacao = filtros.IndicadorRetificacao;
                    reinf.Evento_ReciboRetificacao = filtros.ReciboRetificacao;

                    reinf.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", reinf.DataInicial);
                    reinf.Tomador_tipoInscricaoEstabelecimento = 1;
                    reinf.Tomador_nrInscricaoEstabelecimento = empresaPasso.CNPJ.ToString();
                    reinf.Tomador_indicadorObra = 0;

                    var notasServicosTomados = RetornaNotasServicosTomados(filtros);

                    // Notes whose CodigoTipoServicoEFDReinf is 0 are collected first. For notes 15
                    // and 22 the message names "15, 22", and the whole event is aborted before any
                    // entry is built.
                    var servicoCodigoIndefinido = string.Join(", ", notasServicosTomados.Where(x => x.CodigoTipoServicoEFDReinf == 0).Select(x => x.NumeroNota).ToList());
                    if (!string.IsNullOrEmpty(servicoCodigoIndefinido))
                    {
                        throw new RegraDeNegocioException(string.Format("Nota(s) {0}, possui(em) algum produto que não está classificado como Grupo de Serviço ou não tem o Código do Tipo de Serviço (Reinf) configurado corretamente.)", servicoCodigoIndefinido));
                    }
                    // Notes are grouped by supplier CNPJ and INSS rate, summing contabil value,
                    // INSS base and INSS value. For example, three notes from one CNPJ, two at
                    // rate 11 and one at another rate, give two entries for that CNPJ.
                    var tomados = notasServicosTomados.GroupBy(tot => new { CNPJ = tot.CNPJ, AliquotaINSS = tot.AliquotaINSS }).Select(g => new { g.Key.CNPJ, g.Key.AliquotaINSS, ValorContabil = g.Sum(x => x.ValorContabil), BaseCalculoINSS = g.Sum(x => x.BaseCalculoINSS), ValorINSS = g.Sum(x => x.ValorINSS) }).ToList();

                    foreach (var tomado in tomados)
                    {
                        // Any group whose CNPJ is not exactly 14 characters long, such as an
                        // 11-digit CPF, aborts the event.
                        if (tomado.CNPJ.Length != 14) throw new RegraDeNegocioException("Foi selecionado algum documento que não possui um CNPJ!!!");

                        Prestadores prestador = new Prestadores();
                        prestador.cnpjPrestador = tomado.CNPJ;
                        prestador.vlrTotalBruto = tomado.ValorContabil;
                        prestador.vlrTotalBaseRetencao = tomado.BaseCalculoINSS;
                        prestador.vlrTotalRetencaoPrincipal = tomado.ValorINSS;
                        // Additional and non-retained totals are always zero; only the principal
                        // retention carries the summed INSS.
                        prestador.vlrTotalRetencaoAdicional = 0M;
                        prestador.vlrTotalNaoRetencaoPrincipal = 0M;
                        prestador.vlrTotalNaoRetencaoAdicional = 0M;
                        // A rate of exactly 11 sets indicadorCPRB to 0; any other rate sets 1.
                        prestador.indicadorCPRB = tomado.AliquotaINSS == 11 ? 0 : 1;
                        // RetornaReciboReinf receives the event type, the retification indicator,
                        // the contribuinte, the supplier CNPJ and the period, and its result
                        // becomes the entry's receipt number.
                        prestador.Evento_numeroRecibo = RetornaReciboReinf(Eventos.ServicosTomados, reinf.Evento_indicativoRetificacao, filtros.EmpresaContribuinte, prestador.cnpjPrestador, reinf.Evento_periodoApuracao);

                        i++;
                        prestador.ID = GeraID(i, reinf);

                        if (string.IsNullOrWhiteSpace(IdLote)) { IdLote = prestador.ID; }
                        // The group's notes are selected again by the same CNPJ and rate pair.
                        // Each note therefore lands under exactly one entry, and the entry totals
                        // equal the sums of its documents.
                        var documentosTomados = notasServicosTomados.Where(doc => doc.CNPJ == tomado.CNPJ && doc.AliquotaINSS == tomado.AliquotaINSS).Select(doc => new { Serie = doc.Serie, Numeronota = doc.NumeroNota, Dataemissao = doc.DataEmissao, Valor = doc.ValorContabil, BaseCalculoINSS = doc.BaseCalculoINSS, ValorINSS = doc.ValorINSS, doc.CodigoTipoServicoEFDReinf }).ToList();
                        foreach (var docTomado in documentosTomados)
                        {
                            documento = new Documentos();
                            documento.serie = docTomado.Serie;
                            documento.numeroDocumento = docTomado.Numeronota.ToString();
                            documento.dataEmissaoNF = docTomado.Dataemissao;
                            documento.vlrBruto = docTomado.Valor;
                            documento.obs = "";

                            DocumentosServicos docServicos = new DocumentosServicos();
                            // Each document carries one service line with the note's service code
                            // as text and its INSS base and value. The special-retention amounts
                            // and the 15, 20 and 25 service amounts are zero.
                            docServicos.tipoServico = docTomado.CodigoTipoServicoEFDReinf.ToString();
                            docServicos.vlrBaseRetencao = docTomado.BaseCalculoINSS;
                            docServicos.vlrRetencao = docTomado.ValorINSS;
                            docServicos.vlrRetencaoSub = 0M;
                            docServicos.vlrNaoRetencaoPrincipal = 0M;
                            docServicos.vlrServicos15 = 0M;
                            docServicos.vlrServicos20 = 0M;
                            docServicos.vlrServicos25 = 0M;
                            docServicos.vlrAdicional = 0M;
                            docServicos.vlrNaoRetencaoAdicional = 0M;

                            documento.ListaDocumentosServicos.Add(docServicos);
                            prestador.ListaDocumentos.Add(documento);

                        }
                        reinf.ListaPrestadores.Add(prestador);
                    }

                    reinf.IdLote = IdLote;

                    // With no notes for the filters the list is empty, and nothing is saved or
                    // sent; the returned object still holds the header and period.
                    if (reinf.ListaPrestadores.Count > 0)
                    {
                        GravarReinf(reinf);

                        TomadorServicos tomadorServicos = new TomadorServicos();
                        tomadorServicos.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                        AtualizaProtocoloLoteEnvio(reinf, true);
                        if (!string.IsNullOrEmpty(reinf.Motivo))
                        {
                            AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                        }
                    }
                }

                // R2020 mirrors R2010 for services provided. Notes come from
                // RetornaNotasServicosPrestados, the company is the provider, and each customer
                // CNPJ with an INSS rate becomes a Tomadores entry.
                if (filtros.Evento.Equals("R2020"))
                {
                    Documentos documento = new Documentos();

                    reinf.DataInicial = ConversorHelper.Date(filtros.DataInicial.ToString());
                    reinf.Evento_indicativoRetificacao = filtros.IndicadorRetificacao;
                    reinf.Evento_ReciboRetificacao = filtros.ReciboRetificacao;

                    reinf.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", reinf.DataInicial);
                    // The establishment type follows TipoPessoa, but the number is always the full
                    // CNPJ.
                    reinf.Prestador_tipoInscricaoEstabelecimento = empresaPasso.TipoPessoa == true ? "1" : "2";
                    reinf.Prestador_nrInscricaoEstabelecimento = empresaPasso.CNPJ;

                    var notasServicos = RetornaNotasServicosPrestados(filtros);

                    // Grouping and summing by CNPJ and INSS rate work exactly as in R2010.
                    var prestados = notasServicos.GroupBy(tot => new { tot.CNPJ, tot.AliquotaINSS }).Select(g => new { g.Key.CNPJ, g.Key.AliquotaINSS, ValorContabil = g.Sum(x => x.ValorContabil), BaseCalculoINSS = g.Sum(x => x.BaseCalculoINSS), ValorINSS = g.Sum(x => x.ValorINSS) }).ToList();

                    foreach (var tomador in prestados)
                    {
                        Tomadores tomadorPasso = new Tomadores();
                        // Every taker is sent with inscription type 1 and indicadorObra 0.
                        tomadorPasso.tipoInscricaoTomador = 1;
                        tomadorPasso.nrInscricaoTomador = tomador.CNPJ;
                        tomadorPasso.indicadorObra = 0;
                        tomadorPasso.vlrTotalBruto = tomador.ValorContabil;
                        tomadorPasso.vlrTotalBaseRetencao = tomador.BaseCalculoINSS;
                        tomadorPasso.vlrTotalRetencaoPrincipal = tomador.ValorINSS;
                        tomadorPasso.vlrTotalRetencaoAdicional = 0M;
                        tomadorPasso.vlrTotalNaoRetencaoPrincipal = 0M;
                        tomadorPasso.vlrTotalNaoRetencaoAdicional = 0M;
                        // The receipt lookup uses the ServicosPrestados event type and the taker's
                        // CNPJ.
                        tomadorPasso.Evento_numeroRecibo = RetornaReciboReinf(Eventos.ServicosPrestados, reinf.Evento_indicativoRetificacao, filtros.EmpresaContribuinte, tomadorPasso.nrInscricaoTomador, reinf.Evento_periodoApuracao);

                        i++;
                        tomadorPasso.ID = GeraID(i, reinf);

                        if (string.IsNullOrWhiteSpace(IdLote)) { IdLote = tomadorPasso.ID; }
                        var documentosPrestados = notasServicos.Where(doc => doc.CNPJ == tomador.CNPJ && doc.AliquotaINSS == tomador.AliquotaINSS).Select(doc => new { Serie = doc.Serie, Numeronota = doc.NumeroNota, Dataemissao = doc.DataEmissao, Valor = doc.ValorContabil, BaseCalculoINSS = doc.BaseCalculoINSS, ValorINSS = doc.ValorINSS, doc.CodigoTipoServicoEFDReinf }).ToList();
                        foreach (var docPrestado in documentosPrestados)
                        {
                            documento = new Documentos();
                            documento.serie = docPrestado.Serie;
                            documento.numeroDocumento = docPrestado.Numeronota.ToString();
                            documento.dataEmissaoNF = docPrestado.Dataemissao;
                            documento.vlrBruto = docPrestado.Valor;
                            documento.obs = "";

                            DocumentosServicos docServicos = new DocumentosServicos();
                            docServicos.tipoServico = docPrestado.CodigoTipoServicoEFDReinf.ToString();
                            docServicos.vlrBaseRetencao = docPrestado.BaseCalculoINSS;
                            docServicos.vlrRetencao = docPrestado.ValorINSS;
                            docServicos.vlrRetencaoSub = 0M;
                            docServicos.vlrNaoRetencaoPrincipal = 0M;
                            docServicos.vlrServicos15 = 0M;
                            docServicos.vlrServicos20 = 0M;
                            docServicos.vlrServicos25 = 0M;
                            docServicos.vlrAdicional = 0M;
                            docServicos.vlrNaoRetencaoAdicional = 0M;

                            documento.ListaDocumentosServicos.Add(docServicos);
                            tomadorPasso.ListaDocumentos.Add(documento);

                        }
                        reinf.ListaTomadores.Add(tomadorPasso);
                    }

                    reinf.IdLote = IdLote;

                    // Nothing is saved or sent when no notes were found.
                    if (reinf.ListaTomadores.Count > 0)
                    {
                        GravarReinf(reinf);

                        PrestadorServicos prestadorServicos = new PrestadorServicos();
                        prestadorServicos.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                        AtualizaProtocoloLoteEnvio(reinf, true);
                        if (!string.IsNullOrEmpty(reinf.Motivo))
                        {
                            AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                        }
                    }
                }

                // R2050 sends one aggregate for the company's rural production sales.
                // RetornaValoresComercializacao returns a single record, and null aborts the
                // event.
                if (filtros.Evento.Equals("R2050"))
                {
                    reinf.DataInicial = ConversorHelper.Date(filtros.DataInicial.ToString());
                    reinf.Evento_indicativoRetificacao = filtros.IndicadorRetificacao;
                    reinf.Evento_ReciboRetificacao = filtros.ReciboRetificacao;

                    reinf.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", reinf.DataInicial);

                    ComercializacaoProdutorRural comercializacaoPasso = new ComercializacaoProdutorRural();
                    var comRural = RetornaValoresComercializacao(filtros);

                    if (comRural == null) { throw new RegraDeNegocioException("Não encontrado/selecionado os registros para gerar o evento!"); }

                    i++;
                    // This branch generates a single ID, which also becomes IdLote.
                    comercializacaoPasso.ID = GeraID(i, reinf);
                    if (string.IsNullOrWhiteSpace(IdLote)) { IdLote = comercializacaoPasso.ID; }

                    comercializacaoPasso.tipoInscricaoEstabelecimento = 1;
                    comercializacaoPasso.nrInscricaoEstabelecimento = comRural.CNPJ.ToString();
                    // Gross revenue, Funrural and Senar come from the aggregate; GilRat and all
                    // suspended amounts are zero.
                    comercializacaoPasso.valorReceitaBrutaTotal = comRural.ValorContabil;
                    comercializacaoPasso.valorContribuicaoPrevidenciaria = comRural.ValorFunrural;
                    comercializacaoPasso.valorContribuicaoPrevidenciariaGilRat = 0M;
                    comercializacaoPasso.valorContribuicaoPrevidenciariaSenar = comRural.ValorSenar;
                    comercializacaoPasso.valorContribuicaoPrevidenciariaSuspensa = 0M;
                    comercializacaoPasso.valorContribuicaoPrevidenciariaGilRatSuspensa = 0M;
                    comercializacaoPasso.valorContribuicaoPrevidenciariaSenarSuspensa = 0M;
                    // A single type entry with indicator 7 carries the entire gross revenue, so
                    // the breakdown by type always equals valorReceitaBrutaTotal.
                    ComercializacaoProdutorRuralTipos comercializacaoTipos = new ComercializacaoProdutorRuralTipos();
                    comercializacaoTipos.indicativoComercializacao = 7;
                    comercializacaoTipos.valorReceitaBruta = comRural.ValorContabil;
                    comercializacaoPasso.listComercializacaoTipos.Add(comercializacaoTipos);
                    comercializacaoPasso.Evento_numeroRecibo = RetornaReciboReinf(Eventos.ComercializacaoPJ, reinf.Evento_indicativoRetificacao, filtros.EmpresaContribuinte, comercializacaoPasso.nrInscricaoEstabelecimento, reinf.Evento_periodoApuracao);
                    reinf.evtComercializacaoProdutorRural = comercializacaoPasso;

                    reinf.IdLote = IdLote;
                    GravarReinf(reinf);

                    InfoComercializacaoProdutorRural comercializacaoProdutorRuralInfo = new InfoComercializacaoProdutorRural();
                    comercializacaoProdutorRuralInfo.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));

                    AtualizaProtocoloLoteEnvio(reinf, true);
                    if (!string.IsNullOrEmpty(reinf.Motivo))
                    {
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }

                // R2055 reports rural producer purchases. The Funrural/Senar report query supplies
                // entry records for the selected companies and customers between DataInicial and
                // DataFinal, covering every Funrural type.
                if (filtros.Evento.Equals("R2055"))
                {
                    FiltrosRelatorioFunruralSenar filRelatorio = new FiltrosRelatorioFunruralSenar();
                    filRelatorio.CodEmpresas = filtros.CodEmpresas;
                    filRelatorio.CodClientes = filtros.CodigosClientes;
                    filRelatorio.DataInicial = filtros.DataInicial;
                    filRelatorio.DataFinal = filtros.DataFinal;
                    filRelatorio.Tipo = TipoEntradaSaida.Entrada;
                    filRelatorio.TipoFunrural = TipoFunrural.Todos;

                    var retComprasFuncionario = new RelatorioFunruralSenar(_db).RetornaComprasCPFCNPJReinf(filRelatorio);

                    // An empty result aborts the event before any batch is built.
                    if (retComprasFuncionario.Count == 0) { throw new RegraDeNegocioException("Não encontrado/selecionado os registros para gerar o evento!"); }

                    string mensagemRetorno = string.Empty;
                    // The list is consumed in batches of up to 50. Each pass takes the first
                    // records and removes them, so 120 records give batches of 50, 50 and 20, each
                    // sent as its own Reinf object.
                    while (retComprasFuncionario.Count > 0)
                    {
                        var cemRegistros = retComprasFuncionario.Take(50).ToList();
                        retComprasFuncionario.RemoveAll(r => cemRegistros.Contains(r));

                        // reinf2 copies the layout, environment, process and contribuinte fields
                        // from the header built above. The period and dates come straight from
                        // filtros.
                        EFDReinf.Entidade.Reinf reinf2 = new EFDReinf.Entidade.Reinf();
                        reinf2.IdLote = reinf.IdLote;
                        reinf2.VersaoLeiaute = reinf.VersaoLeiaute;
                        reinf2.Evento_tipoAmbiente = reinf.Evento_tipoAmbiente;
                        reinf2.Evento_processoEmissao = reinf.Evento_processoEmissao;
                        reinf2.Evento_versaoProcesso = reinf.Evento_versaoProcesso;
                        reinf2.Contribuinte_tipoInscricao = reinf.Contribuinte_tipoInscricao;
                        reinf2.Contribuinte_nrInscricao = reinf.Contribuinte_nrInscricao;
                        // A null DataInicial falls back to the current time for this field.
                        reinf2.DataInicial = filtros.DataInicial ?? DateTime.Now;
                        reinf2.Evento_indicativoRetificacao = filtros.IndicadorRetificacao;
                        reinf2.Evento_ReciboRetificacao = filtros.ReciboRetificacao;
                        reinf2.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", filtros.DataInicial);
                        reinf2.RetificaoeSocial1250 = string.Empty;
                        reinf2.Contribuinte_CodEmpresas = filtros.EmpresaContribuinte;

                        AdquirenteAquisicaoProdutoRural adquirenteAquisicaoProdutoRural = null;
                        AquisicaoProdutorRural aquisicaoProdutorRural = null;

                        // A batch may span several companies. Each distinct CodEmpresas is loaded
                        // from TAB_Empresas and becomes one adquirente, and records whose company
                        // is not found there are left out of the batch's event.
                        var empresasDistintas = cemRegistros.Select(x => x.CodEmpresas).Distinct().ToList();
                        var empresas = _db.TAB_Empresas.Where(emp => empresasDistintas.Contains(emp.Cod)).ToList();

                        foreach (var emp in empresas)
                        {
                            adquirenteAquisicaoProdutoRural = new AdquirenteAquisicaoProdutoRural();
                            // TipoPessoa true sends the CNPJ as a CNPJ inscription; otherwise
                            // NumeroCAEPF is sent as CAEPF.
                            adquirenteAquisicaoProdutoRural.Adquirente_tipoInscricaoEstabelecimento = emp.TipoPessoa == true ? TipoInscricaoAdquirente.CNPJ : TipoInscricaoAdquirente.CAEPF;
                            adquirenteAquisicaoProdutoRural.Adquirente_nrInscricaoEstabelecimento = emp.TipoPessoa == true ? emp.CNPJ : emp.NumeroCAEPF;
                            adquirenteAquisicaoProdutoRural.CodEmpresas = emp.Cod;
                            var registros = cemRegistros.Where(x => x.CodEmpresas == emp.Cod).ToList();
                            foreach (var item in registros)
                            {
                                aquisicaoProdutorRural = new AquisicaoProdutorRural();
                                aquisicaoProdutorRural.CodEmpresas = item.CodEmpresas;
                                i++;
                                // IDs are generated against reinf2 while i keeps rising across
                                // batches, so the second batch continues numbering where the first
                                // stopped.
                                aquisicaoProdutorRural.ID = GeraID(i, reinf2);
                                // IdLote is set from the first record of the first batch and never
                                // changes afterwards, so every batch is saved and sent with that
                                // same value.
                                if (string.IsNullOrWhiteSpace(IdLote)) { IdLote = aquisicaoProdutorRural.ID; }

                                // Documents longer than 11 characters are treated as CNPJ: 14
                                // digits gives CNPJ, 11 gives CPF.
                                aquisicaoProdutorRural.tipoInscricaoProdutor = item.DocumentoCliente.Length > 11 ? TipoInscricaoProdutor.CNPJ : TipoInscricaoProdutor.CPF;
                                aquisicaoProdutorRural.nrInscricaoProdutor = item.DocumentoCliente;

                                // Only the FolhaPagamento contribution type sends "S"; any other
                                // type sends an empty indicator.
                                if (item.TipoContribuicaoPrevidenciaria == TipoTributacaoContribuicaoPrevidenciaria.FolhaPagamento)
                                {
                                    aquisicaoProdutorRural.indicadorContribuicaoFolhaPagamento = "S";
                                }
                                else
                                {
                                    aquisicaoProdutorRural.indicadorContribuicaoFolhaPagamento = string.Empty;
                                }

                                aquisicaoProdutorRural.indicativoAquisicao = item.IndicativoAquisicaoProdutorRural.RetornaEnum<IndicativoAquisicaoProdutorRural>();
                                // ValorIntegral is used when it is positive; zero or a negative
                                // value falls back to ValorContabil.
                                aquisicaoProdutorRural.valorBruto = item.ValorIntegral > 0M ? item.ValorIntegral : item.ValorContabil;
                                aquisicaoProdutorRural.valorContribuicaoPrevidenciaria = item.ValorFunrural;
                                aquisicaoProdutorRural.valorRAT = item.ValorRAT;
                                aquisicaoProdutorRural.valorSenar = item.ValorSenar;
                                // The receipt lookup uses the record's own company and producer
                                // document rather than EmpresaContribuinte.
                                aquisicaoProdutorRural.Evento_numeroRecibo = RetornaReciboReinf(Eventos.AquisicaoProdutorRural, reinf2.Evento_indicativoRetificacao, aquisicaoProdutorRural.CodEmpresas, aquisicaoProdutorRural.nrInscricaoProdutor, reinf2.Evento_periodoApuracao);

                                adquirenteAquisicaoProdutoRural.ListaAquisicaoProdutorRural.Add(aquisicaoProdutorRural);
                            }
                            reinf2.ListaAdquirenteAquisicaoProdutoRural.Add(adquirenteAquisicaoProdutoRural);
                        }

                        reinf2.IdLote = IdLote;
                        // Each pass takes at least one record, so this condition holds for every
                        // batch the loop reaches.
                        if (cemRegistros.Count > 0)
                        {
                            GravarReinf(reinf2);

                            InfoAquisicaoProdutorRural aquisicaoProdutorRuralInfo = new InfoAquisicaoProdutorRural();
                            aquisicaoProdutorRuralInfo.EnviarEvento(reinf2, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));

                            AtualizaProtocoloLoteEnvio(reinf2, true);
                            if (!string.IsNullOrEmpty(reinf2.Motivo))
                            {
                                AtualizarRetorno(reinf2, !filtros.ManterRegistroRejeicao);
                                // Motives from every rejected batch are concatenated without a
                                // separator and copied to the returned header object after the
                                // loop. The header itself is never saved or sent in this branch.
                                mensagemRetorno += reinf2.Motivo;
                            }

                            // Waits three seconds after each sent batch before the next one is
                            // built.
                            Thread.Sleep(3000);
                        }
                    }
                    if (!string.IsNullOrWhiteSpace(mensagemRetorno))
                        reinf.Motivo = mensagemRetorno;
                }

                if (filtros.Evento.Equals("R2098"))
                {
                    // MesAnoFechamentoAbertura is read as MMYYYY and rebuilt as 01/MM/YYYY before
                    // parsing, so the period is that month in yyyy-MM form.
                    DateTime periodoApuracao = ConversorHelper.Date(string.Format("{0}/{1}/{2}", "01", filtros.MesAnoFechamentoAbertura.Substring(0, 2), filtros.MesAnoFechamentoAbertura.Substring(2)));
                    reinf.DataInicial = periodoApuracao;
                    reinf.Evento_periodoApuracao = periodoApuracao.ToString("yyyy-MM");
                    // The opening event carries only its ID; the period and contribuinte come from
                    // the header.
                    AberturaPeriodo evento = new AberturaPeriodo();
                    i++;
                    evento.ID = GeraID(i, reinf);

                    if (string.IsNullOrWhiteSpace(IdLote))
                    {
                        IdLote = evento.ID;
                    }

                    reinf.evtAbertura = evento;
                    reinf.IdLote = IdLote;
                    GravarReinf(reinf);

                    Abertura eventoAbertura = new Abertura();
                    eventoAbertura.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));

                    AtualizaProtocoloLoteEnvio(reinf, true);
                    if (!string.IsNullOrEmpty(reinf.Motivo))
                    {
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }

                if (filtros.Evento.Equals("R2099"))
                {
                    // Parses MesAnoFechamentoAbertura as MMYYYY, the same way as R2098.
                    DateTime periodoApuracao = ConversorHelper.Date(string.Format("{0}/{1}/{2}", "01", filtros.MesAnoFechamentoAbertura.Substring(0, 2), filtros.MesAnoFechamentoAbertura.Substring(2)));
                    reinf.DataInicial = periodoApuracao;
                    reinf.Evento_periodoApuracao = periodoApuracao.ToString("yyyy-MM");

                    FechamentoPeriodo evento = new FechamentoPeriodo();
                    evento.Responsavel_nmResp = empresaPasso.Contador;
                    evento.Responsavel_cpfResp = empresaPasso.CPFContador;
                    // Here the accountant's phone goes through FormataTelefone, whereas R1000
                    // reduces it to digits.
                    evento.Responsavel_telefone = FormataTelefone(empresaPasso.TelefoneContador);
                    evento.Responsavel_email = empresaPasso.EmailContador;

                    i++;
                    evento.ID = GeraID(i, reinf);

                    if (string.IsNullOrWhiteSpace(IdLote))
                    {
                        IdLote = evento.ID;
                    }

                    // Only the companies returned by RetornaEmpresasMatrizFiliais for these
                    // filters are counted below.
                    var empresasMovimento = RetornaEmpresasMatrizFiliais(filtros);
                    // Counts TAB_Reinf rows for the closing period whose Situacao is "N", one
                    // count per periodic event type. The Evento codes are stored without the
                    // leading R that filtros.Evento uses.
                    var contagemRegistros = new
                    {
                        qtdReinfR2010 = _db.TAB_Reinf.Where(tom => tom.Evento == "2010" && tom.PeriodoApuracao == reinf.Evento_periodoApuracao && empresasMovimento.Contains(tom.CodEmpresasContribuinte) && tom.Situacao == "N").Select(tom => tom.Cod).Count(),
                        qtdReinfR2020 = _db.TAB_Reinf.Where(pre => pre.Evento == "2020" && pre.PeriodoApuracao == reinf.Evento_periodoApuracao && empresasMovimento.Contains(pre.CodEmpresasContribuinte) && pre.Situacao == "N").Select(pre => pre.Cod).Count(),
                        qtdReinfR2050 = _db.TAB_Reinf.Where(agro => agro.Evento == "2050" && agro.PeriodoApuracao == reinf.Evento_periodoApuracao && empresasMovimento.Contains(agro.CodEmpresasContribuinte) && agro.Situacao == "N").Select(agro => agro.Cod).Count(),
                        qtdReinfR2055 = _db.TAB_Reinf.Where(agro => agro.Evento == "2055" && agro.PeriodoApuracao == reinf.Evento_periodoApuracao && empresasMovimento.Contains(agro.CodEmpresasContribuinte) && agro.Situacao == "N").Select(agro => agro.Cod).Count()
                    };

                    // A count above zero sets the matching flag to "S". The two expense flags and
                    // the CPRB flag are always "N".
                    evento.Fechamento_evtServTm = contagemRegistros.qtdReinfR2010 > 0 ? "S" : "N";
                    evento.Fechamento_evtServPr = contagemRegistros.qtdReinfR2020 > 0 ? "S" : "N";
                    evento.Fechamento_evtAssDespRec = "N";
                    evento.Fechamento_evtAssDespRep = "N";
                    evento.Fechamento_evtComProd = contagemRegistros.qtdReinfR2050 > 0 ? "S" : "N";
                    evento.Fechamento_evtAquis = contagemRegistros.qtdReinfR2055 > 0 ? "S" : "N";
                    evento.Fechamento_evtCPRB = "N";
                    reinf.evtFechamento = evento;
                    reinf.IdLote = IdLote;
                    GravarReinf(reinf);

                    Fechamento fechamento = new Fechamento();
                    fechamento.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                    AtualizaProtocoloLoteEnvio(reinf, true);
                    if (!string.IsNullOrEmpty(reinf.Motivo))
                    {
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }

                // R4010 reports payments to individual beneficiaries. Notes come from
                // RetornaNotasContribuicoesPrevidenciarias, and each distinct document and name
                // pair becomes a BeneficiarioPessoaFisica.
                if (filtros.Evento.Equals("R4010"))
                {
                    Documentos documento = new Documentos();

                    reinf.DataInicial = ConversorHelper.Date(filtros.DataInicial.ToString());
                    reinf.Evento_indicativoRetificacao = filtros.IndicadorRetificacao;
                    reinf.Evento_ReciboRetificacao = filtros.ReciboRetificacao;

                    reinf.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", reinf.DataInicial);
                    reinf.BeneficiarioPF_tipoInscricaoEstabelecimento = empresaPasso.TipoPessoa == true ? "1" : "2";
                    // The establishment number is the CNPJ when TipoPessoa is true and the CPF
                    // otherwise.
                    reinf.BeneficiarioPF_nrInscricaoEstabelecimento = empresaPasso.TipoPessoa == true ? empresaPasso.CNPJ : empresaPasso.CPF;

                    var notasContribPrevidenciarias = RetornaNotasContribuicoesPrevidenciarias(filtros);

                    // Grouping uses document and name together, while the records attached below
                    // are selected by document only.
                    var qtdFornecedores = notasContribPrevidenciarias.GroupBy(nt => new { nt.CNPJCPF, nt.Cliente }).Select(g => new { CPF = g.Key.CNPJCPF, Nome = g.Key.Cliente }).ToList();

                    foreach (var beneficiario in qtdFornecedores)
                    {
                        BeneficiarioPessoaFisica fornecedor = new BeneficiarioPessoaFisica();
                        i++;
                        fornecedor.ID = GeraID(i, reinf);
                        if (string.IsNullOrWhiteSpace(IdLote)) { IdLote = fornecedor.ID; }
                        fornecedor.Evento_numeroRecibo = RetornaReciboReinf(Eventos.BeneficiarioPessoaFisica, reinf.Evento_indicativoRetificacao, filtros.EmpresaContribuinte, beneficiario.CPF, reinf.Evento_periodoApuracao);
                        fornecedor.CPFBeneficiario = beneficiario.CPF;
                        fornecedor.NomeBeneficiario = beneficiario.Nome;

                        var registros = notasContribPrevidenciarias.Where(x => x.CNPJCPF == beneficiario.CPF).ToList();

                        // RetornaPagamentosPessoFisica turns the beneficiary's notes into its
                        // payment list.
                        fornecedor.PagamentosBeneficiarioPessoaFisica = RetornaPagamentosPessoFisica(registros);

                        reinf.ListaPagamentoBeneficiarioPessoaFisicas.Add(fornecedor);
                    }

                    reinf.IdLote = IdLote;

                    // With no beneficiaries, nothing is saved or sent.
                    if (reinf.ListaPagamentoBeneficiarioPessoaFisicas.Count > 0)
                    {
                        GravarReinf(reinf);

                        PagamentoBeneficiarioPessoaFisica pagBeneficiarioCpf = new PagamentoBeneficiarioPessoaFisica();
                        pagBeneficiarioCpf.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                        AtualizaProtocoloLoteEnvio(reinf, true);
                        if (!string.IsNullOrEmpty(reinf.Motivo))
                        {
                            AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                        }
                    }
                }

                // R4020 repeats the R4010 flow for legal-entity beneficiaries, using
                // RetornaPagamentos for the payment list. The establishment number is always the
                // CNPJ.
                if (filtros.Evento.Equals("R4020"))
                {
                    Documentos documento = new Documentos();

                    reinf.DataInicial = ConversorHelper.Date(filtros.DataInicial.ToString());
                    reinf.Evento_indicativoRetificacao = filtros.IndicadorRetificacao;
                    reinf.Evento_ReciboRetificacao = filtros.ReciboRetificacao;

                    reinf.Evento_periodoApuracao = string.Format("{0:yyyy-MM}", reinf.DataInicial);
                    reinf.BeneficiarioPJ_tipoInscricaoEstabelecimento = empresaPasso.TipoPessoa == true ? "1" : "2";
                    reinf.BeneficiarioPJ_nrInscricaoEstabelecimento = empresaPasso.CNPJ;

                    var notasContribPrevidenciarias = RetornaNotasContribuicoesPrevidenciarias(filtros);

                    var qtdFornecedores = notasContribPrevidenciarias.GroupBy(nt => new { nt.CNPJCPF, nt.Cliente }).Select(g => new { CNPJ = g.Key.CNPJCPF, Nome = g.Key.Cliente }).ToList();

                    foreach (var beneficiario in qtdFornecedores)
                    {
                        BeneficiarioPessoaJuridica fornecedor = new BeneficiarioPessoaJuridica();
                        i++;
                        fornecedor.ID = GeraID(i, reinf);
                        if (string.IsNullOrWhiteSpace(IdLote)) { IdLote = fornecedor.ID; }
                        fornecedor.Evento_numeroRecibo = RetornaReciboReinf(Eventos.BeneficiarioPessoaJuridica, reinf.Evento_indicativoRetificacao, filtros.EmpresaContribuinte, beneficiario.CNPJ, reinf.Evento_periodoApuracao);
                        fornecedor.CNPJBeneficiario = beneficiario.CNPJ;
                        fornecedor.NomeBeneficiario = beneficiario.Nome;

                        var registros = notasContribPrevidenciarias.Where(x => x.CNPJCPF == beneficiario.CNPJ).ToList();

                        fornecedor.PagamentosBeneficiarioPessoaJuridica = RetornaPagamentos(registros);

                        reinf.ListaPagamentoBeneficiarioPessoaJuridicas.Add(fornecedor);
                    }

                    reinf.IdLote = IdLote;

                    if (reinf.ListaPagamentoBeneficiarioPessoaJuridicas.Count > 0)
                    {
                        GravarReinf(reinf);

                        PagamentoBeneficiarioPessoaJuridica pagBeneficiarioCnpj = new PagamentoBeneficiarioPessoaJuridica();
                        pagBeneficiarioCnpj.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                        AtualizaProtocoloLoteEnvio(reinf, true);
                        if (!string.IsNullOrEmpty(reinf.Motivo))
                        {
                            AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                        }
                    }
                }

                // R4099 opens or closes the R-4000 series for a period.
                // IndicadorAberturaFechamento selects which, and the accountant is sent as the
                // responsible person.
                if (filtros.Evento.Equals("R4099"))
                {
                    DateTime periodoApuracao = ConversorHelper.Date(string.Format("{0}/{1}/{2}", "01", filtros.MesAnoFechamentoAbertura.Substring(0, 2), filtros.MesAnoFechamentoAbertura.Substring(2)));
                    reinf.DataInicial = periodoApuracao;
                    reinf.Evento_periodoApuracao = periodoApuracao.ToString("yyyy-MM");
                    AberturaFechamento4000 evento = new AberturaFechamento4000();
                    evento.Responsavel_Nome = empresaPasso.Contador;
                    evento.Responsavel_CPF = empresaPasso.CPFContador;
                    evento.Responsavel_Telefone = FormataTelefone(empresaPasso.TelefoneContador);
                    evento.Responsavel_Email = empresaPasso.EmailContador;
                    evento.Indicativo = filtros.IndicadorAberturaFechamento.RetornaEnum<IndicativoAberturaFechamento>();
                    i++;
                    evento.ID = GeraID(i, reinf);

                    if (string.IsNullOrWhiteSpace(IdLote))
                    {
                        IdLote = evento.ID;
                    }

                    reinf.evtAberturaFechamento4000 = evento;
                    reinf.IdLote = IdLote;
                    GravarReinf(reinf);

                    AberturaFechamentoR4000 evento4099 = new AberturaFechamentoR4000();
                    evento4099.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                    AtualizaProtocoloLoteEnvio(reinf, true);
                    if (!string.IsNullOrEmpty(reinf.Motivo))
                    {
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }

                // R9000 deletes a previously sent event described by reinfEx, which must be
                // supplied.
                if (filtros.Evento.Equals("R9000"))
                {
                    if (reinfEx == null)
                    {
                        throw new RegraDeNegocioException("Informações para exclusão não encontradas!");
                    }

                    // perApuracao is reduced to digits and read as YYYYMM, so YYYY-MM becomes
                    // YYYYMM and then 01/MM/YYYY for DataInicial. The period field keeps
                    // perApuracao as given.
                    var ano = TextoHelper.SomenteNumeros(reinfEx.perApuracao);
                    ano = string.Format("{0}/{1}/{2}", "01", ano.Substring(4), ano.Substring(0, 4));
                    reinf.DataInicial = ConversorHelper.Date(ano);
                    i++;
                    // The ID is written into the caller's ExclusaoEvento object before that object
                    // is attached as evtExclusao.
                    reinfEx.ID = GeraID(i, reinf);

                    if (string.IsNullOrWhiteSpace(IdLote))
                    {
                        IdLote = reinfEx.ID;
                    }

                    reinf.Evento_periodoApuracao = reinfEx.perApuracao;
                    reinf.evtExclusao = reinfEx;
                    reinf.IdLote = IdLote;
                    GravarReinf(reinf);

                    Exclusao evento9099 = new Exclusao();
                    evento9099.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(empresaPasso.Cod, empresaPasso.SenhaCertificado, true, usarCertificadoMatriz: empresaPasso.UsarCertificadoMatrizReinf));
                    AtualizaProtocoloLoteEnvio(reinf, true);
                    if (!string.IsNullOrEmpty(reinf.Motivo))
                    {
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is caught here; other exception types skip this
                // call. AtualizaProtocoloLoteEnvio still runs with whatever the object holds, and
                // the error is then rethrown as a new RegraDeNegocioException built from the
                // message and ex.InnerException.
                AtualizaProtocoloLoteEnvio(reinf, true);
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }

            // For R2055 this is the header object, not the batch objects that were actually sent.
            return reinf;
        }

    }
}
