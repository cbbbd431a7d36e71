/*
 * Wraps a SOAP NFS-e web service as a WCF client built on ClientBase over the NfseWSServiceSoap
 * contract, which the class also implements. Each of the ten operations appears in four forms: an
 * explicit interface method that passes a request message object straight to base.Channel, and its
 * explicit task-based twin; a public synchronous method that packs a header XML string and a data
 * XML string into that request type, calls the explicit form through a cast to the interface and
 * returns the reply's outputXML; and a public async method that builds the same request but hands
 * back the task of the whole response object. The constructors only choose how ClientBase finds
 * the binding and address, and no other state is kept here.
 */
using System.Net.Http;
using System.Threading.Tasks;

namespace Jalritor.NFS_e.NFSe_Services_WebISS_2_02 {
    /// <summary>
    /// DebuggerStepThrough makes the debugger step over these members, so to inspect a call, break
    /// in the caller or on the returned reply rather than inside this class.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NfseWSServiceSoapClient : global::System.ServiceModel.ClientBase<NfseWSServiceSoap>, NfseWSServiceSoap
    {
        /// <summary>
        /// Relies on ClientBase to find the endpoint for this contract in the application
        /// configuration; the body itself adds nothing.
        /// </summary>
        public NfseWSServiceSoapClient() {
            
        }

        /// <summary>
        /// The name must match an endpoint entry configured for this contract; both the binding and
        /// the address come from that entry.
        /// </summary>
        public NfseWSServiceSoapClient(string endpointConfigurationName) : base(endpointConfigurationName) {
        }

        /// <summary>
        /// The binding still comes from the named configuration entry, while the given string
        /// replaces the configured address, so one entry can serve several service URLs.
        /// </summary>
        public NfseWSServiceSoapClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress) {
        }

        /// <summary>
        /// Works like the string overload, but an EndpointAddress can also carry an identity and
        /// address headers along with the URI.
        /// </summary>
        public NfseWSServiceSoapClient(string endpointConfigurationName, global::System.ServiceModel.EndpointAddress remoteAddress) : base(endpointConfigurationName, remoteAddress) {
        }

        /// <summary>
        /// Needs no configuration entry: binding and address are supplied in code, so transport,
        /// security and timeouts are whatever the caller set on the binding.
        /// </summary>
        public NfseWSServiceSoapClient(global::System.ServiceModel.Channels.Binding binding, global::System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress) {
        }

        /// <summary>
        /// Only reachable through the interface; base.Channel is the proxy that ClientBase builds
        /// from the binding and address, so this call sends the SOAP message and blocks until the
        /// reply arrives or an exception is raised.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseResponse NfseWSServiceSoap.GerarNfse(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseRequest request)
        {
            return base.Channel.GerarNfse(request);
        }
        
        /// <summary>
        /// Gerar NFS-e
        /// Esse método é origem da classe Helper que lhe permite informar seus 
        /// parametros separados, um para cabeçalho e outro para os dados da mensagem do web service 
        /// porem convertidos para string (XML), e não os objetos complexos como o método padrão criado
        /// automaticamente pelo CODE GEN do Visual Studio.
        /// </summary>
        /// <param name="nfseCabecMsg">Mensagem XML convertida em string</param>
        /// <param name="nfseDadosMsg">Mensagem XML convertida em string</param>
        /// <returns>Retorna mensagem XML convertida em string</returns>
        public string GerarNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Both strings go into the request unchanged; nothing here checks that they are
            // non-null or well-formed XML, so such problems only show up at the service.
            var request = new GerarNfseRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // The cast is needed because the request-object overload is an explicit
            // implementation; without it the compiler sees only the public string overloads, none
            // of which takes a GerarNfseRequest.
            var response = ((NfseWSServiceSoap)(this)).GerarNfse(request);

            // Callers get only the reply XML as text and must parse it themselves; any other
            // member of the response object is dropped here.
            return response.outputXML;
        }

        /// <summary>
        /// Task-based counterpart of the explicit GerarNfse above, likewise reachable only through
        /// the interface.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseResponse> NfseWSServiceSoap.GerarNfseAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseRequest request)
        {
            // Returns the channel's task without awaiting it, so no continuation runs inside this
            // class.
            return base.Channel.GerarNfseAsync(request);
        }
        
        /// <summary>
        /// Unlike the synchronous string overload, this returns the task of the full
        /// GerarNfseResponse, so after awaiting it the caller reads outputXML itself.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseResponse> GerarNfseAsync(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Built the same way as in GerarNfse; a change to the request fields has to be made in
            // both overloads to keep them in step.
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            // Same cast as in the synchronous overload, here resolving to the explicit async
            // implementation.
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).GerarNfseAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseResponse NfseWSServiceSoap.CancelarNfse(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseRequest request) {
            // Passes the request message object to the channel untouched; no field is read or
            // filled in here.
            return base.Channel.CancelarNfse(request);
        }

        /// <summary>
        /// 4.4  Cancelar NFS-e 
        /// Esse método é origem da classe Helper que lhe permite informar seus 
        /// parametros separados, um para cabeçalho e outro para os dados da mensagem do web service 
        /// porem convertidos para string (XML), e não os objetos complexos como o método padrão criado
        /// automaticamente pelo CODE GEN do Visual Studio.
        /// </summary>
        /// <param name="nfseCabecMsg">Mensagem XML convertida em string</param>
        /// <param name="nfseDadosMsg">Mensagem XML convertida em string</param>
        /// <returns>Retorna mensagem XML convertida em string</returns>
        public string CancelarNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            // The two strings are placed exactly as given, in the same two fields every operation
            // in this class uses.
            var request = new CancelarNfseRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // The interface cast reaches the explicit CancelarNfse, which does the actual channel
            // call.
            var response = ((NfseWSServiceSoap)(this)).CancelarNfse(request);

            // Only outputXML leaves this method; a SOAP fault never comes back as a value, because
            // WCF raises it as a FaultException from the call above.
            return response.outputXML;
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseResponse> NfseWSServiceSoap.CancelarNfseAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseRequest request) {
            return base.Channel.CancelarNfseAsync(request);
        }
        
        /// <summary>
        /// Returns a task of CancelarNfseResponse rather than a string, so it cannot simply replace
        /// the string-returning CancelarNfse in calling code.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseResponse> CancelarNfseAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            // The returned task completes when the channel's reply has been read into a
            // CancelarNfseResponse.
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).CancelarNfseAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseResponse NfseWSServiceSoap.SubstituirNfse(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseRequest request) {
            // Same forwarding pattern as the other explicit methods; which channel method is
            // called, not the content of the strings, picks the SOAP operation.
            return base.Channel.SubstituirNfse(request);
        }

        /// <summary>
        /// 4.5  Substituir NFSe
        /// </summary>
        /// <param name="nfseCabecMsg">Mensagem XML convertida em string</param>
        /// <param name="nfseDadosMsg">Mensagem XML convertida em string</param>
        /// <returns>Retorna mensagem XML convertida em string</returns>
        public string SubstituirNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Header and data strings are packed as in the other operations; only the request type
            // differs.
            var request = new SubstituirNfseRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // Blocks the calling thread for the whole round trip, bounded by the binding's send
            // and receive timeouts.
            var response = ((NfseWSServiceSoap)(this)).SubstituirNfse(request);

            // The reply XML is returned without being inspected, so errors reported inside it have
            // to be detected by the caller.
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseResponse> NfseWSServiceSoap.SubstituirNfseAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfseAsync(request);
        }
        
        /// <summary>
        /// Async form of SubstituirNfse; the request object is built before any network activity
        /// starts.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseResponse> SubstituirNfseAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            // Resolves to the explicit SubstituirNfseAsync above through the interface cast.
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).SubstituirNfseAsync(request);
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoResponse NfseWSServiceSoap.RecepcionarLoteRpsSincrono(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoRequest request) {
            // Synchronous batch call; the explicit form keeps the message-object overload out of
            // the public surface of this class.
            return base.Channel.RecepcionarLoteRpsSincrono(request);
        }

        /// <summary>
        /// 4.1  Recepcionar Lote RPS SINCRONO
        /// </summary>
        /// <param name="nfseCabecMsg">Mensagem XML convertida em string</param>
        /// <param name="nfseDadosMsg">Mensagem XML convertida em string</param>
        /// <returns>Retorna mensagem XML convertida em string</returns>
        public string RecepcionarLoteRpsSincrono(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Fills the same two fields as every other request type in this class.
            var request = new RecepcionarLoteRpsSincronoRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // The cast reaches the explicit RecepcionarLoteRpsSincrono, which sends the message
            // and waits for the reply.
            var response = ((NfseWSServiceSoap)(this)).RecepcionarLoteRpsSincrono(request);

            // Returns the reply XML as text for the caller to parse.
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoResponse> NfseWSServiceSoap.RecepcionarLoteRpsSincronoAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoRequest request) {
            // Hands the channel's task straight back to the caller.
            return base.Channel.RecepcionarLoteRpsSincronoAsync(request);
        }
        
        /// <summary>
        /// Returns a task of the full response object rather than a string.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoResponse> RecepcionarLoteRpsSincronoAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).RecepcionarLoteRpsSincronoAsync(request);
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsResponse NfseWSServiceSoap.RecepcionarLoteRps(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsRequest request) {
            // A separate channel method from RecepcionarLoteRpsSincrono, so the two batch
            // operations reach different SOAP operations despite identical request fields.
            return base.Channel.RecepcionarLoteRps(request);
        }

        /// <summary>
        /// 4.2  Recepcionar Lote RPS ASSINCRONO
        /// </summary>
        /// <param name="nfseCabecMsg">Mensagem XML convertida em string</param>
        /// <param name="nfseDadosMsg">Mensagem XML convertida em string</param>
        /// <returns>Retorna mensagem XML convertida em string</returns>
        public string RecepcionarLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Mirrors RecepcionarLoteRpsSincrono field for field; only the request type and the
            // channel method differ, so swapping them sends the batch to the other operation.
            var request = new RecepcionarLoteRpsRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // Blocking call through the interface cast to the explicit RecepcionarLoteRps.
            var response = ((NfseWSServiceSoap)(this)).RecepcionarLoteRps(request);

            // The reply text is passed on unchanged, with no check of its content here.
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsResponse> NfseWSServiceSoap.RecepcionarLoteRpsAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRpsAsync(request);
        }
        
        /// <summary>
        /// Async form; after awaiting, the caller reads outputXML from the
        /// RecepcionarLoteRpsResponse.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).RecepcionarLoteRpsAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsResponse NfseWSServiceSoap.ConsultarLoteRps(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        /// <summary>
        /// Carries no doc comment, unlike the operations above, yet follows the same pattern: pack
        /// both strings, call the explicit implementation, return outputXML.
        /// </summary>
        public string ConsultarLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // The cast is what routes this call to the explicit ConsultarLoteRps and from there to
            // the channel.
            var response = ((NfseWSServiceSoap)(this)).ConsultarLoteRps(request);

            // The caller receives only the reply XML as a string.
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsResponse> NfseWSServiceSoap.ConsultarLoteRpsAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRpsAsync(request);
        }
        
        /// <summary>
        /// Returns a task of ConsultarLoteRpsResponse; awaiting it yields the response object, not
        /// the XML string.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).ConsultarLoteRpsAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoResponse NfseWSServiceSoap.ConsultarNfseServicoPrestado(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoRequest request) {
            // Forwards the request message object to the channel unchanged.
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public string ConsultarNfseServicoPrestado(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Fills the same two fields as every other request type in this class.
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // Blocking call; its outputXML is returned on the next line.
            var response = ((NfseWSServiceSoap)(this)).ConsultarNfseServicoPrestado(request);
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoResponse> NfseWSServiceSoap.ConsultarNfseServicoPrestadoAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestadoAsync(request);
        }
        
        /// <summary>
        /// Async form returning the task of the full response object.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).ConsultarNfseServicoPrestadoAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoResponse NfseWSServiceSoap.ConsultarNfseServicoTomado(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoRequest request) {
            // Same forwarding pattern as the other explicit methods.
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public string ConsultarNfseServicoTomado(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Request built from the two strings as they were passed in.
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // Reaches the explicit ConsultarNfseServicoTomado through the interface cast.
            var response = ((NfseWSServiceSoap)(this)).ConsultarNfseServicoTomado(request);

            // Only the reply XML leaves this method.
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoResponse> NfseWSServiceSoap.ConsultarNfseServicoTomadoAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomadoAsync(request);
        }
        
        /// <summary>
        /// Async form; the caller reads outputXML after awaiting.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).ConsultarNfseServicoTomadoAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaResponse NfseWSServiceSoap.ConsultarNfsePorFaixa(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaRequest request) {
            // Forwards to the channel without inspecting the request.
            return base.Channel.ConsultarNfsePorFaixa(request);
        }
        
        /// <summary>
        /// Follows the same pack, call and return outputXML pattern as the operations above.
        /// </summary>
        public string ConsultarNfsePorFaixa(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // The cast reaches the explicit ConsultarNfsePorFaixa, which sends the message.
            var response = ((NfseWSServiceSoap)(this)).ConsultarNfsePorFaixa(request);

            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaResponse> NfseWSServiceSoap.ConsultarNfsePorFaixaAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaRequest request)
        {
            // Hands the channel's task straight back without awaiting it.
            return base.Channel.ConsultarNfsePorFaixaAsync(request);
        }
        
        /// <summary>
        /// Returns a task of ConsultarNfsePorFaixaResponse rather than the reply string.
        /// </summary>
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaResponse> ConsultarNfsePorFaixaAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).ConsultarNfsePorFaixaAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsResponse NfseWSServiceSoap.ConsultarNfsePorRps(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsRequest request) {
            // Forwards the request message object to the channel.
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        /// <summary>
        /// Packs the two strings, makes the blocking call and returns the reply XML, like every
        /// other synchronous string overload here.
        /// </summary>
        public string ConsultarNfsePorRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg
            };

            // Interface cast to the explicit ConsultarNfsePorRps; without it, this call would not
            // compile.
            var response = ((NfseWSServiceSoap)(this)).ConsultarNfsePorRps(request);

            // Reply XML returned as text for the caller to parse.
            return response.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsResponse> NfseWSServiceSoap.ConsultarNfsePorRpsAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsRequest request) {
            // Explicit async form; reachable only through the interface.
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }
        
        public global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(string nfseCabecMsg, string nfseDadosMsg) {
            var request = new global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsRequest() {
                nfseCabecMsg = nfseCabecMsg,
                nfseDadosMsg = nfseDadosMsg};
            // Resolves to the explicit ConsultarNfsePorRpsAsync above, which returns the channel's
            // task.
            return ((global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.NfseWSServiceSoap)(this)).ConsultarNfsePorRpsAsync(request);
        }
    }
}
