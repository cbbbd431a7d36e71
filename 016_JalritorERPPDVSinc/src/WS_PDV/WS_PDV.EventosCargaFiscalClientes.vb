' Declares twenty-two public completion events on a SOAP HTTP client proxy class, each typed by
' its own delegate declared elsewhere in the namespace. Because the class is partial, these
' declarations merge with its other parts at compile time, so any part can raise them with
' RaiseEvent. Nothing here raises or subscribes to them; callers attach handlers with AddHandler
' or WithEvents.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV

    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each event uses an explicit delegate type, so Visual Basic generates the backing field
        ''' and add/remove accessors, and raising one with no handlers attached does nothing rather
        ''' than throwing.
        ''' </summary>
        Public Event CarregaBancosCompleted As CarregaBancosCompletedEventHandler

        Public Event CarregaCentrosCustoCompleted As CarregaCentrosCustoCompletedEventHandler

        Public Event CarregaProdutosCompleted As CarregaProdutosCompletedEventHandler

        Public Event CarregaCodigoBarraCompleted As CarregaCodigoBarraCompletedEventHandler

        Public Event CarregaEstoqueCompleted As CarregaEstoqueCompletedEventHandler

        Public Event CarregaPrecosCompleted As CarregaPrecosCompletedEventHandler

        Public Event CarregaRegrasPromocoesCompleted As CarregaRegrasPromocoesCompletedEventHandler

        Public Event CarregaProdutosGradeTiposCompleted As CarregaProdutosGradeTiposCompletedEventHandler

        Public Event GravaReducaoZCompleted As GravaReducaoZCompletedEventHandler

        Public Event GravaFechamentoCaixaCompleted As GravaFechamentoCaixaCompletedEventHandler

        Public Event RetornaReducaoZCompleted As RetornaReducaoZCompletedEventHandler

        Public Event RetornaClienteAlternativoCompleted As RetornaClienteAlternativoCompletedEventHandler

        Public Event RetornaLimiteCreditoCompleted As RetornaLimiteCreditoCompletedEventHandler

        Public Event RetornaStatusClienteCompleted As RetornaStatusClienteCompletedEventHandler

        Public Event VerificaSenhaLiberacaoCompleted As VerificaSenhaLiberacaoCompletedEventHandler

        Public Event RetornaDadosNotaCompleted As RetornaDadosNotaCompletedEventHandler

        Public Event GravaTransportadorCompleted As GravaTransportadorCompletedEventHandler

        Public Event ConsultaSQLDatasetCompleted As ConsultaSQLDatasetCompletedEventHandler

        Public Event PegaCampoCompleted As PegaCampoCompletedEventHandler

        Public Event RetornaProdutosGertecCompleted As RetornaProdutosGertecCompletedEventHandler

        Public Event GravaSPEDECFCompleted As GravaSPEDECFCompletedEventHandler

        ''' <summary>
        ''' Adding an event here requires its delegate type to exist in the namespace, or the class
        ''' will not compile.
        ''' </summary>
        Public Event GravaLogAtualizacaoCompleted As GravaLogAtualizacaoCompletedEventHandler

    End Class

End Namespace
