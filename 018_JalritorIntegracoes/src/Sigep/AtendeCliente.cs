/*
 * Wraps the SIGEP postal SOAP service for one set of credentials. It can list the services on a
 * contract and posting card, list service-to-additional-service pairs, generate a label with its
 * check digit, and send a PLP to get its numeric id. The boolean given to the constructor picks
 * production when true and homologation when false. That flag chooses the endpoint address in
 * RetornaURL and which generated client class is built, and most public methods hand off to a
 * matching Homologacao method. Every call builds a fresh HTTPS BasicHttpBinding and client, sends
 * the stored user and password, and rethrows any failure as a plain Exception, swapping the
 * Portuguese WCF timeout message for a friendlier one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using Jalritor.Integracoes.Sigep.Entidades;
using System.Net;

namespace Jalritor.Integracoes.Sigep
{
    public class AtendeCliente
    {
        /// <summary>
        /// True selects production and false homologation; RetornaURL and every public method read
        /// it to choose the address and the client type.
        /// </summary>
        private bool _tipoAmbiente;
        /// <summary>
        /// Credentials are stored as given, with no checks, and sent as the last two arguments of
        /// every remote call.
        /// </summary>
        private string _usuario;
        private string _senha;

        public AtendeCliente(bool tipoAmbiente, string usuario, string senha)
        {

            _tipoAmbiente = tipoAmbiente;

            _usuario =usuario;

            _senha = senha;

            // Sets the process-wide default for ServicePointManager connections, so it also
            // affects other HTTP clients in the same application domain; the HTTPS calls made here
            // then negotiate TLS 1.2.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

        }

        //Obtem Informações do Contrato e Cartão de Postagem.
        public List<Entidades.ServicosCartaoPostagem> ConsultaServicosCartaoPostagem(string idContrato, string idCartaoPostagem)
        {

            try
            {

                // Homologation requests go through the parallel method that uses the homologation
                // client types, so the rest of this body only runs in production.
                if (_tipoAmbiente == false)
                { return ConsultaServicosCartaoPostagemHomologacao(idContrato, idCartaoPostagem); }


                var binding = new BasicHttpBinding();

                // Transport mode is needed because the endpoint address is HTTPS; with no security
                // mode the binding rejects the https scheme.
                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                // Raises the reply size limit to 1,000,000 bytes from the WCF default of 65,536,
                // so long service lists are not rejected.
                binding.MaxReceivedMessageSize = 1000000L;

                // Two minutes; when this is exceeded, WCF raises the timeout whose localized
                // message is matched in the catch block.
                binding.SendTimeout = new TimeSpan(0, 2, 0);

                var endpointAddress = new EndpointAddress(RetornaURL());

                AtendeClienteSigep.AtendeClienteClient AtendeCliente = new AtendeClienteSigep.AtendeClienteClient(binding, endpointAddress);

                var response =new  List<AtendeClienteSigep.servicoERP>() ;

                var listServicos = new List<Entidades.ServicosCartaoPostagem>();

                // The results of buscaServicos replace the empty list created above.
                response = AtendeCliente.buscaServicos(idContrato, idCartaoPostagem, _usuario, _senha).ToList();

                foreach (AtendeClienteSigep.servicoERP obj in response)
                {
                    // Every space in the code is removed, so "04162 " becomes "04162";
                    // ObrigaValorACobrar is read from the nested servicoSigep object of each item.
                    listServicos.Add(new ServicosCartaoPostagem()
                    {
                        Codigo = obj.codigo.Replace(" ", string.Empty),
                        ID = obj.id,
                        Descricao = obj.descricao,
                        ObrigaValorACobrar = obj.servicoSigep.exigeValorCobrar
                    });
                }

                return listServicos;

            }
            catch (Exception ex)
            {
                string msgErro = ex.Message;

                // The match is on the Portuguese text of the WCF timeout message, so it only
                // applies when the runtime reports errors in that language; any other error keeps
                // its own message.
                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta")) //Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                // The original exception is kept as InnerException. Callers always receive a plain
                // Exception, including for the exceptions thrown on purpose inside the try block.
                throw new Exception(msgErro, ex);
            }
        }

        //Obtem informações do Serviço X Serviços Adicionais
        public List<ServicoXServicosAdicionais>ConsultaServicosXServicosAdicionais()
        {
            try
            {
                var binding = new BasicHttpBinding();

                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                binding.MaxReceivedMessageSize = 1000000L;

                binding.SendTimeout = new TimeSpan(0, 2, 0);
                var endpointAddress = new EndpointAddress(RetornaURL());

                // lisRetorno holds the raw strings from the service; listRetorno holds the parsed
                // entries returned to the caller.
                List<string> lisRetorno = new List<string>();
                List<Entidades.ServicoXServicosAdicionais> listRetorno = new List<ServicoXServicosAdicionais>();

                string[] strResultados = null;

                // This operation has no separate homologation method: the flag only picks which
                // generated client class is built, and the address comes from RetornaURL in both
                // cases.
                if (_tipoAmbiente == true)
                    lisRetorno = new AtendeClienteSigep.AtendeClienteClient(binding, endpointAddress).buscaServicosXServicosAdicionais(_usuario, _senha).ToList();
                else
                    lisRetorno = new AtendeClienteSigepHomologacao.AtendeClienteClient(binding, endpointAddress).buscaServicosXServicosAdicionais(_usuario, _senha).ToList();


                foreach (string servicosAdicionais in lisRetorno)
                {
                    // Each entry is a semicolon-separated record. Fields 0, 2 and 3 fill the
                    // result and field 1 is not read, so "a;b;c;d" gives CodServicos a,
                    // IDServicosAdicionais c and SiglaServicosAdicionais d.
                    strResultados = servicosAdicionais.Split(';');
                    if (strResultados.Length>0)
                    listRetorno.Add(new ServicoXServicosAdicionais() { CodServicos = strResultados[0], IDServicosAdicionais = strResultados[2], SiglaServicosAdicionais = strResultados[3] });
                }
                return listRetorno;

            }
            catch (Exception ex)
            {
                string msgErro = ex.Message;

                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta"))//Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                throw new Exception(msgErro, ex);

            }
        }

        //Geração de Etiqueta.
        public string SolicitaEtiquetas(string numeroCartaoPostagem, string codAdministrativo, string codServico,string idServico, string CNPJ, string cepOrigem, string cepDestino)
        {
            // Runs three remote steps in order: posting card status, service availability between
            // the two postal codes, then the label request. Either check throws first, so
            // solicitaEtiquetas is not called when a check fails.
            try
            {

                if (_tipoAmbiente == false)
                {  
                    return SolicitaEtiquetasHomologacao( numeroCartaoPostagem,  codAdministrativo,  codServico, idServico, CNPJ,  cepOrigem,  cepDestino);
                }
                var binding = new BasicHttpBinding();

                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                binding.MaxReceivedMessageSize = 1000000L;

                binding.SendTimeout = new TimeSpan(0, 2, 0);

                var endpointAddress = new EndpointAddress(RetornaURL());

                AtendeClienteSigep.AtendeClienteClient AtendeCliente = new AtendeClienteSigep.AtendeClienteClient(binding, endpointAddress);
                // The Desconhecido starting value is overwritten by the service reply a few lines
                // below.
                AtendeClienteSigep.statusCartao statusCartaoPostagem = AtendeClienteSigep.statusCartao.Desconhecido;


                statusCartaoPostagem = AtendeCliente.getStatusCartaoPostagem(numeroCartaoPostagem, _usuario, _senha); //Busca numero de cartoes para obter o status.
                // The description is compared after lowering its case, so any casing of normal
                // passes; any other status aborts with that status text in the message.
                if (Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(statusCartaoPostagem, true).ToLower() != "normal")//Se for NORMAL o Cartão estará ativo.
                {
                    throw new Exception(string.Format("Cartão de Postagem {0}. Não foi possível gerar a etiqueta.",Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(statusCartaoPostagem, true)));
                }

                var resultado = AtendeCliente.verificaDisponibilidadeServico(Evvavex.Util.ConversorHelper.Int(codAdministrativo), codServico, cepOrigem, cepDestino, _usuario, _senha);

                // The reply is read as code#description, and only the numeric part decides whether
                // to go on.
                string[] lista = resultado.Split('#');
                int code = Evvavex.Util.ConversorHelper.Int(lista[0]);
                string descr = lista[1];
                int[] listaCodigosErro = { 0, 10, 11 };
                // Codes 0, 10 and 11 let label generation continue; any other code throws with the
                // description part of the reply as its message.
                if (!listaCodigosErro.Contains(code))
                {
                    throw new Exception(descr);
                }

                // Requests a quantity of one for the given service id. Only the first
                // comma-separated entry of the reply is kept; its spaces are stripped and it is
                // completed with a check digit.
                string etiquetas = AtendeCliente.solicitaEtiquetas("C", CNPJ, Evvavex.Util.ConversorHelper.Long(idServico), 1, _usuario, _senha); //Usa CNPJ por operar com pessoa jurídica.
                etiquetas = GeraEtiquetaComDigitoVerificador(etiquetas.Split(',')[0].Replace(" ", ""));
 
                return etiquetas;

            }
            catch (Exception ex)
            {
                string msgErro = ex.Message;
                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta")) //Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                throw new Exception(msgErro, ex);
            }
        }

        // Retorna etiqueta com digito verificador.
        private string GeraEtiquetaComDigitoVerificador(string numeroEtiqueta)
        {
            // Splits a label such as "DL76023727BR" into the prefix "DL", the slice from index 2
            // that holds the digits, and the suffix "BR" taken from index 10 onward.
            string siglaEtiqueta = numeroEtiqueta.Substring(0, 2);
            string numeroEtiquetaSemSigla = numeroEtiqueta.Substring(2, 10);
            string siglaPaisEtiqueta = numeroEtiqueta.Substring(10).Trim();
            string nfinal = numeroEtiquetaSemSigla;
            string digitoVerificador;
            // Fixed weights are applied position by position to the eight digits, and the weighted
            // sum modulo 11 yields the check digit.
            int[] multiplicador = { 8, 6, 4, 2, 3, 5, 9, 7 };
            int soma = 0;
            int resto;

            if (numeroEtiqueta.Length < 12)
            {
                nfinal = "Erro";
            }
            else if (numeroEtiquetaSemSigla.Length < 8 && numeroEtiqueta.Length == 12)
            {
                string parte = "";
                for (int i = 8 - numeroEtiquetaSemSigla.Length; i > 0; i--)
                {
                    parte = parte + "0";
                }
                nfinal = parte + numeroEtiquetaSemSigla;
            }
            else
            {
                // In the usual 12-character case the middle slice holds the eight digits followed
                // by the suffix, so only its first eight characters are kept: "76023727BR" becomes
                // "76023727".
                nfinal = numeroEtiquetaSemSigla.Substring(0, 8);
            }

            // Worked example for 76023727: 7x8 + 6x6 + 0x4 + 2x2 + 3x3 + 7x5 + 2x9 + 7x7 = 207.
            for (int i = 0; i < 8; i++)
            {
                soma = soma + Evvavex.Util.ConversorHelper.Int(nfinal.Substring(i, 1)) * multiplicador[i];
            }

            // For the example, 207 mod 11 is 9.
            resto = soma % 11;


            // Remainder 0 maps to 5 and remainder 1 maps to 0, because 11 minus either would give
            // the two-digit values 11 or 10.
            if (resto == 0)
            {
                digitoVerificador = "5";
            }
            else if (resto == 1)
            {
                digitoVerificador = "0";
            }
            else
            {
                // Remainders 2 to 10 give the single digits 9 down to 1; the example's remainder 9
                // gives 2.
                digitoVerificador = Evvavex.Util.ConversorHelper.Int((decimal)(11 - resto)) + "";
            }

            nfinal = nfinal + digitoVerificador;
            // Reassembles prefix, eight digits, check digit and suffix, so the example returns
            // "DL760237272BR".
            nfinal = siglaEtiqueta + nfinal + siglaPaisEtiqueta;

            return nfinal;
        }

        //Obtem o ID do PLP.
        public string SolicitaIDPLP(string xml, int idPLPCliente, string cartaoPostagem, string[] listaEtiquetas)
        {
            // Sends the XML payload, the caller's own PLP number, the posting card and the label
            // list to fechaPlpVariosServicos, and returns the numeric id it gives back as text.
            try
            {
                if (_tipoAmbiente == false)
                {
                    return SolicitaIDPLPHomologacao(xml, idPLPCliente, cartaoPostagem, listaEtiquetas);
                }
                var binding = new BasicHttpBinding();

                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                binding.MaxReceivedMessageSize = 1000000L;

                binding.SendTimeout = new TimeSpan(0, 2, 0);

                var endpointAddress = new EndpointAddress(RetornaURL());

                AtendeClienteSigep.AtendeClienteClient AtendeCliente = new AtendeClienteSigep.AtendeClienteClient(binding, endpointAddress);

                Int64 retornoIDPLP = AtendeCliente.fechaPlpVariosServicos(xml, idPLPCliente, cartaoPostagem, listaEtiquetas, _usuario, _senha);

                return retornoIDPLP.ToString();
            }

            catch (Exception ex)
            {
                string msgErro = ex.Message;
                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta")) //Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                throw new Exception(msgErro, ex);
            }
        }

        //Retorna a URL de produção ou homologação do sigep.
        private string RetornaURL()
        {
            // Every method builds its endpoint from this value, the Homologacao ones included, so
            // the address used follows the flag rather than the method called.
            if (_tipoAmbiente == true)
                return "https://apps.correios.com.br/SigepMasterJPA/AtendeClienteService/AtendeCliente?wsdl";
            else
                return "https://apphom.correios.com.br/SigepMasterJPA/AtendeClienteService/AtendeCliente?wsdl";
        }



        #region HOMOLOGACAO
        //Obtem Informações do Contrato e Cartão de Postagem.
        public List<Entidades.ServicosCartaoPostagem> ConsultaServicosCartaoPostagemHomologacao(string idContrato, string idCartaoPostagem)
        {
            // Same mapping as the production lookup, using the homologation client and its
            // servicoERP type.
            try
            {
                var binding = new BasicHttpBinding();

                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                binding.MaxReceivedMessageSize = 1000000L;

                binding.SendTimeout = new TimeSpan(0, 2, 0);

                var endpointAddress = new EndpointAddress(RetornaURL());

                AtendeClienteSigepHomologacao.AtendeClienteClient AtendeCliente = new AtendeClienteSigepHomologacao.AtendeClienteClient(binding, endpointAddress);

                var response = new List<AtendeClienteSigepHomologacao.servicoERP>();

                var listServicos = new List<Entidades.ServicosCartaoPostagem>();

                response = AtendeCliente.buscaServicos(idContrato, idCartaoPostagem, _usuario, _senha).ToList();

                foreach (AtendeClienteSigepHomologacao.servicoERP obj in response)
                {
                    listServicos.Add(new ServicosCartaoPostagem() {Codigo = obj.codigo.Replace(" ", string.Empty), ID = obj.id, Descricao = obj.descricao ,ObrigaValorACobrar=obj.servicoSigep.exigeValorCobrar});
                }

                return listServicos;

            }
            catch (Exception ex)
            {
                string msgErro = ex.Message;

                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta")) //Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                throw new Exception(msgErro, ex);
            }
        }

        //Geração de Etiqueta.
        public string SolicitaEtiquetasHomologacao(string numeroCartaoPostagem, string codAdministrativo, string codServico, string idServico, string CNPJ, string cepOrigem, string cepDestino)
        {
            // Same three-step sequence as SolicitaEtiquetas, using the homologation client and its
            // statusCartao enum.
            try
            {
                var binding = new BasicHttpBinding();

                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                binding.MaxReceivedMessageSize = 1000000L;

                binding.SendTimeout = new TimeSpan(0, 2, 0);

                var endpointAddress = new EndpointAddress(RetornaURL());

                AtendeClienteSigepHomologacao.AtendeClienteClient AtendeCliente = new AtendeClienteSigepHomologacao.AtendeClienteClient(binding, endpointAddress);
                AtendeClienteSigepHomologacao.statusCartao statusCartaoPostagem = AtendeClienteSigepHomologacao.statusCartao.Desconhecido;
                 

                // Sets the same process-wide TLS 1.2 default as the constructor again, before this
                // method's first remote call.
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                statusCartaoPostagem = AtendeCliente.getStatusCartaoPostagem(numeroCartaoPostagem, _usuario, _senha); //Busca numero de cartoes para obter o status.
                if (Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(statusCartaoPostagem, true).ToLower() != "normal")//Se for NORMAL o Cartão estará ativo.
                {
                    throw new Exception(string.Format("Cartão de Postagem {0}. Não foi possível gerar a etiqueta.", Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(statusCartaoPostagem, true)));
                }

                var resultado = AtendeCliente.verificaDisponibilidadeServico(Evvavex.Util.ConversorHelper.Int(codAdministrativo), codServico, cepOrigem, cepDestino, _usuario, _senha);

                string[] lista = resultado.Split('#');
                int code = Evvavex.Util.ConversorHelper.Int(lista[0]);
                string descr = lista[1];
                // Same accepted availability codes as the production path: 0, 10 and 11.
                int[] listaCodigosErro = { 0, 10, 11 };
                if (!listaCodigosErro.Contains(code))
                {
                    throw new Exception(descr);
                }

                string etiquetas = AtendeCliente.solicitaEtiquetas("C", CNPJ, Evvavex.Util.ConversorHelper.Long(idServico), 1, _usuario, _senha); //Usa CNPJ por operar com pessoa jurídica.
                // Uses the shared check-digit routine, so labels from both environments are
                // completed the same way.
                etiquetas = GeraEtiquetaComDigitoVerificador(etiquetas.Split(',')[0].Replace(" ", ""));

                return etiquetas;

            }
            catch (Exception ex)
            {
                string msgErro = ex.Message;
                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta")) //Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                throw new Exception(msgErro, ex);
            }
        }

        //Obtem o ID do PLP.
        public string SolicitaIDPLPHomologacao(string xml, int idPLPCliente, string cartaoPostagem, string[] listaEtiquetas)
        {
            try
            {
                // Same PLP request as SolicitaIDPLP, sent through the homologation client class.
                var binding = new BasicHttpBinding();

                binding.Security.Mode = BasicHttpSecurityMode.Transport;

                binding.MaxReceivedMessageSize = 1000000L;

                binding.SendTimeout = new TimeSpan(0, 2, 0);

                var endpointAddress = new EndpointAddress(RetornaURL());

                AtendeClienteSigepHomologacao.AtendeClienteClient AtendeCliente = new AtendeClienteSigepHomologacao.AtendeClienteClient(binding, endpointAddress);

                Int64 retornoIDPLP = AtendeCliente.fechaPlpVariosServicos(xml, idPLPCliente, cartaoPostagem, listaEtiquetas, _usuario, _senha);

                return retornoIDPLP.ToString();
            }

            catch (Exception ex)
            {
                string msgErro = ex.Message;
                if (msgErro.Contains("O canal de solicitação atingiu o tempo limite ao aguardar uma resposta")) //Se for erro de time out, trata mensagem para orientar o usuário.
                    msgErro = "O WebService do SIGEP WEB demorou muito tempo para responder. Aguarde alguns instantes e tente novamente!";

                throw new Exception(msgErro, ex);
            }
        }
        #endregion HOMOLOGACAO
    }
}
