' Declares completion events for an asynchronous SOAP web service client proxy, one event per
' named operation, so callers are told when a call finishes instead of blocking. Each event has
' its own handler delegate type, so a subscriber gets that operation's own result arguments. .NET
' events reach only handlers attached when they are raised, so a handler must be subscribed before
' its asynchronous call starts.
Option Strict On
Option Explicit On


Namespace WS_PDV
    
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Events for the Retorna operations; changing a delegate's signature affects every
        ''' subscriber of that event.
        ''' </summary>
        Public Event RetornaNaturezasCompleted As RetornaNaturezasCompletedEventHandler
        
        Public Event RetornaBandeirasCartaoCompleted As RetornaBandeirasCartaoCompletedEventHandler
        
        Public Event RetornaCentrosCustoCompleted As RetornaCentrosCustoCompletedEventHandler
        
        Public Event RetornaProdutosEstoqueGradeSQLCompleted As RetornaProdutosEstoqueGradeSQLCompletedEventHandler
        
        Public Event RetornaProdutosCompleted As RetornaProdutosCompletedEventHandler
        
        Public Event RetornaClientesCompleted As RetornaClientesCompletedEventHandler
        
        Public Event RetornaEmpresasCompleted As RetornaEmpresasCompletedEventHandler
        
        Public Event RetornaBancosCompleted As RetornaBancosCompletedEventHandler
        
        Public Event RetornaCidadesCompleted As RetornaCidadesCompletedEventHandler
        
        Public Event RetornaPreVendasPendentesCompleted As RetornaPreVendasPendentesCompletedEventHandler
        
        Public Event RetornaPreVendaItensCompleted As RetornaPreVendaItensCompletedEventHandler
        
        Public Event RetornaPreVendaTitulosCompleted As RetornaPreVendaTitulosCompletedEventHandler
        
        ''' <summary>
        ''' These events use their own delegate types like the rest; an event with no subscriber
        ''' simply has no listener and raises no error.
        ''' </summary>
        Public Event TestaNaturezaPrazoCompleted As TestaNaturezaPrazoCompletedEventHandler
        
        Public Event SetaStatusEmitidoCompleted As SetaStatusEmitidoCompletedEventHandler
        
        ''' <summary>
        ''' The Carrega events are separate from the similarly named Retorna ones (for example
        ''' CarregaCidades versus RetornaCidades), so each needs its own handler.
        ''' </summary>
        Public Event CarregaCidadesCompleted As CarregaCidadesCompletedEventHandler
        
        Public Event CarregaUsuariosCompleted As CarregaUsuariosCompletedEventHandler
        
        Public Event CarregaClientesCompleted As CarregaClientesCompletedEventHandler
        
        Public Event CarregaClientesCentrosCustoCompleted As CarregaClientesCentrosCustoCompletedEventHandler
        
        Public Event CarregaFuncionariosCompleted As CarregaFuncionariosCompletedEventHandler
        
        Public Event CarregaICMUFCompleted As CarregaICMUFCompletedEventHandler
        
        Public Event CarregaNaturezasCompleted As CarregaNaturezasCompletedEventHandler
        
        Public Event CarregaBandeirasCartaoCompleted As CarregaBandeirasCartaoCompletedEventHandler
        
    End Class
    
End Namespace
