/*
 * Queries a contributor's evtTotalContrib return and records the outcome on the Reinf entity.
 * EnviarEvento checks the certificate and fetches the return through
 * Transmissao.ConsultarFechamento. ProcessarRetorno then copies the receipt into
 * evtConsultaFechamento and sets Motivo, and EnviarEvento saves the raw return to a success or
 * error folder. ProcessarRetorno reports a rejection by throwing RegraDeNegocioException, which
 * EnviarEvento turns into an "Erro:" Motivo.
 */
using Jalritor.EFDReinf.UtilReinf;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorContribuinte;
using Evvavex.Util;
using Jalritor.EFDReinf.Entidade;

namespace Jalritor.EFDReinf
{
    public class ConsultarFechamento
    {
        public ConsultarFechamento()
        {
        }

        /// <summary>
        /// The expiry check throws RegraDeNegocioException but sits outside the try, so it still
        /// reaches the caller.
        /// </summary>
        public Entidade.Reinf EnviarEvento(Entidade.Reinf reinf, X509Certificate2 certificado)
        {
            #region VALIDA CERTIFICADO
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                throw new RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
            }

            #endregion

            #region TRANSMISśO

            try
            {
                Jalritor.EFDReinf.UtilReinf.XmlHelper MetodosXml = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
                Patch_Arquivos Patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
                // The query URL is derived from the entity itself.
                string uriAmbiente = WebServiceURL.DefineURLConsulta(reinf);


                //CONSULTA
                #region ATRIBUIÇÕES
                Jalritor.EFDReinf.UtilReinf.Transmissao transmissao = new Jalritor.EFDReinf.UtilReinf.Transmissao();
                // The query call needs the entity as well as the certificate and URL.
                XmlDocument xmlRetorno = transmissao.ConsultarFechamento(reinf, certificado, uriAmbiente);
                #endregion

                //PROCESSA RETORNO DA CONSULTA
                ProcessarRetorno(reinf, xmlRetorno);

                //SALVA ARQUIVO DE RETORNO DA CONSULTA
                if (reinf.Motivo == "SUCESSO")
                {
                    string caminhoRetorno = Patch.Reinf_EnvioRetorno;
                    // The file name uses reinf.IdLote as the caller left it; this class never
                    // assigns it.
                    reinf.XmlRetEnvio = MetodosXml.SalvarXML(xmlRetorno, caminhoRetorno, MetodosXml.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env_ret), null);
                }
                else
                {
                    string caminhoRetorno = Patch.Reinf_EnvioRetornoErros;
                    // Accepted returns with any other description land here, and XmlRetEnvio keeps
                    // its previous value.
                    MetodosXml.SalvarXML(xmlRetorno, caminhoRetorno, MetodosXml.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env_ret), null);
                }
            }
            catch (RegraDeNegocioException erro)
            {
                #region MENSAGEM DE ERRO
                // An empty response yields just "Erro:", since ProcessarRetorno throws an empty
                // message in that case. No return file is saved on this path.
                reinf.Motivo = "Erro:" + erro.Message;
                #endregion
            }
            return reinf;

            #endregion
        }

        #region RETORNO DA CONSULTA
        /// <summary>
        /// Stores retEventos on evtConsultaFechamento for both outcomes. Code 0 also records the
        /// event ID and receipt and sets Motivo to descRetorno. Any other code records only the
        /// code and raw XML, then throws the joined occurrences.
        /// </summary>
        private void ProcessarRetorno(Entidade.Reinf reinf, XmlDocument xmlRetorno)
        {
            string msg = "";

            // msg is still empty here, so the exception carries no text.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException(msg);
            }

            XmlHelper MetodosXml = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
            var retorno = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v1_05_01.retornoTotalizadorContribuinte.Reinf>(xmlRetorno);
            ReinfEvtTotalContrib evtTotalContrib = new Schemas.v1_05_01.retornoTotalizadorContribuinte.ReinfEvtTotalContrib();
            evtTotalContrib = retorno.evtTotalContrib;
            ReinfEvtTotalContribIdeRecRetorno ideRecRetorno = new Schemas.v1_05_01.retornoTotalizadorContribuinte.ReinfEvtTotalContribIdeRecRetorno();
            ideRecRetorno = evtTotalContrib.ideRecRetorno;

            TStatus ideStatus = new TStatus();
            ideStatus = ideRecRetorno.ideStatus;

            // Only cdRetorno 0 counts as accepted; every other value takes the rejection path.
            if (ideStatus.cdRetorno == 0)
            {
                TDadosProcessamentoEvento infoRecEv = evtTotalContrib.infoRecEv;
                reinf.evtConsultaFechamento.ID = infoRecEv.idEv.ToString();

                ReinfEvtTotalContribInfoTotalContrib infoTotalContrib = evtTotalContrib.infoTotalContrib;

                Entidade.Retornos retornos = new Entidade.Retornos();
                retornos.codRetorno = ideStatus.cdRetorno;
                retornos.nrRecArqBase = infoTotalContrib.nrRecArqBase;
                retornos.XmlRetEnvio = xmlRetorno.OuterXml;

                reinf.evtConsultaFechamento.retEventos = retornos;
                msg = ideStatus.descRetorno;
            }
            else
            {
                // Occurrences are joined one per line as codResp-dscResp; for example, (A, x) and
                // (B, y) give "A-x\nB-y". With no occurrences the exception message is empty.
                var ocorrenciasRetorno = ideStatus.regOcorrs.ToList();
                string contagem = "";
                foreach (TRegistroOcorrencias ocorrencia in ocorrenciasRetorno)
                {
                    if (!String.IsNullOrEmpty(contagem)) { contagem += "\n"; }
                    contagem += string.Format("{0}-{1}", ocorrencia.codResp, ocorrencia.dscResp);
                }

                if (contagem.Length > 0)
                    msg += contagem;


                ReinfEvtTotalContribInfoTotalContrib infoTotalContrib = new ReinfEvtTotalContribInfoTotalContrib();
                infoTotalContrib = evtTotalContrib.infoTotalContrib;

                Entidade.Retornos retornos = new Entidade.Retornos();
                retornos.codRetorno = ideStatus.cdRetorno;
                retornos.XmlRetEnvio = xmlRetorno.OuterXml;

                reinf.evtConsultaFechamento.retEventos = retornos;
                // This is thrown after retEventos is stored, so the caller keeps the rejection
                // code and XML while Motivo becomes "Erro:" plus this text.
                throw new RegraDeNegocioException(msg);
            }
            // Reached only on code 0.
            reinf.Motivo = msg;
        }
        #endregion

    }
}
