' Adds a set of public completion events to the WS_PDV SOAP client proxy, which derives from
' SoapHttpClientProtocol, with one event per operation name, each typed by its own handler
' delegate. Callers subscribe to the event that matches the operation whose result they want.
Option Strict On
Option Explicit On


Namespace WS_PDV
    
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each event here is distinct, so a handler attached to this one runs only when this event
        ''' is raised, never for the other operations declared below.
        ''' </summary>
        Public Event GravaCancelamentoCupomCompleted As GravaCancelamentoCupomCompletedEventHandler
        
        Public Event GravaBancosCaixaCompleted As GravaBancosCaixaCompletedEventHandler
        
        Public Event ExcluiBancosCaixaCompleted As ExcluiBancosCaixaCompletedEventHandler
        
        Public Event GravaTituloCompleted As GravaTituloCompletedEventHandler
        
        Public Event ExcluiTituloCompleted As ExcluiTituloCompletedEventHandler
        
        Public Event CancelaCupomCompleted As CancelaCupomCompletedEventHandler
        
        Public Event CancelaPreVendaCompleted As CancelaPreVendaCompletedEventHandler
        
        Public Event GravaPreVendaCompleted As GravaPreVendaCompletedEventHandler
        
        ''' <summary>
        ''' As with every event in this class, raising it with no subscribers does nothing, so a
        ''' caller must attach a handler before the outcome can be observed.
        ''' </summary>
        Public Event VerificaConexaoCompleted As VerificaConexaoCompletedEventHandler
        
        Public Event VerificaDataHoraCompleted As VerificaDataHoraCompletedEventHandler
        
        Public Event GravaEventoCompleted As GravaEventoCompletedEventHandler
        
        Public Event PegaArquivoCompleted As PegaArquivoCompletedEventHandler
        
        Public Event PegaImagemProdutoCompleted As PegaImagemProdutoCompletedEventHandler
        
        Public Event UploadArquivoCompleted As UploadArquivoCompletedEventHandler
        
        Public Event PegaVencimentoFaturamentoCompleted As PegaVencimentoFaturamentoCompletedEventHandler
        
        Public Event RetornaSenhaFuncionarioCompleted As RetornaSenhaFuncionarioCompletedEventHandler
        
        Public Event PegaSaldoBancoCompleted As PegaSaldoBancoCompletedEventHandler
        
        Public Event TransferenciaEntreBancosCompleted As TransferenciaEntreBancosCompletedEventHandler
        
        Public Event RelatorioHTMLCompleted As RelatorioHTMLCompletedEventHandler
        
        Public Event DadosClienteCompleted As DadosClienteCompletedEventHandler
        
        Public Event RetornaAliquotasCompleted As RetornaAliquotasCompletedEventHandler
        
        ''' <summary>
        ''' All parts of the partial class WS_PDV compile into one type, so these events are visible
        ''' to code in every other part.
        ''' </summary>
        Public Event RetornaVendedoresCompleted As RetornaVendedoresCompletedEventHandler
        
    End Class
    
End Namespace
