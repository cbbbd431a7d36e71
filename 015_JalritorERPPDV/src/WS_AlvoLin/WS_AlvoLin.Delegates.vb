Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin
    
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaSenhaFuncionarioCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaSenhaFuncionarioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaParcelasCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaParcelasCartaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaClientesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaClientesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaFuncionariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaFuncionariosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaUsuariosFuncionariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosFuncionariosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaUsuariosCondicoesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosCondicoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaClientesFuncionariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaClientesFuncionariosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaNaturezasCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaNaturezasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaCondicoesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCondicoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaBandeirasCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaBandeirasCartaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaBandeirasCartaoParcelasCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaBandeirasCartaoParcelasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaBancosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaBancosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaBancosEmpresasCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaBancosEmpresasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaEstoqueCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaEstoqueCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaProdutosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaProdutosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaProdutosOrigemEmpresaCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaProdutosOrigemEmpresaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaCodigoBarraCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCodigoBarraCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaEstoqueCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaEstoqueCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaPrecosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaPrecosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaProdutosGradeTipoCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaProdutosGradeTipoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaRegrasPromocoesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaRegrasPromocoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaGruposProdutosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaGruposProdutosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaProdutosLotesDetalhesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaProdutosLotesDetalhesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaRegrasICMSCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaRegrasICMSCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaRegrasICMSEmpresasCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaRegrasICMSEmpresasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaRegrasICMSNaturezaOperacaoCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaRegrasICMSNaturezaOperacaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaRegrasICMSNCMCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaRegrasICMSNCMCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaConexaoCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaConexaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaDataHoraCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaDataHoraCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaCupomNFCeCompletedEventHandler(ByVal sender As Object, ByVal e As GravaCupomNFCeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaNFCePendentesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaNFCePendentesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub TransmiteNFCePendenteCompletedEventHandler(ByVal sender As Object, ByVal e As TransmiteNFCePendenteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaFormasPagamentoNFCeCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaFormasPagamentoNFCeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CancelaTefFormasPagamentoNFCeCompletedEventHandler(ByVal sender As Object, ByVal e As CancelaTefFormasPagamentoNFCeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CancelarNFCeCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarNFCeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CancelarNFCeSincCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarNFCeSincCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaNFCeConsultaCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaNFCeConsultaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaUltimaNotaClienteCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaUltimaNotaClienteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaDadosNFCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaDadosNFCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaDadosNFItensCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaDadosNFItensCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaDadosNFPagamentosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaDadosNFPagamentosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ReemprimirNFCeCompletedEventHandler(ByVal sender As Object, ByVal e As ReemprimirNFCeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaAtualizacoesCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaAtualizacoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaLogAtualizacaoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaLogAtualizacaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaSinvVendaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSinvVendaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaSincVendaCanceladaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSincVendaCanceladaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaSincCaixaFechamento_AberturaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSincCaixaFechamento_AberturaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaSincCaixaFechamento_FechamentoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSincCaixaFechamento_FechamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaSincCaixaFechamentoLancamentoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSincCaixaFechamentoLancamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaSincCaixaCegoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSincCaixaCegoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub AbrirCaixaSincCompletedEventHandler(ByVal sender As Object, ByVal e As AbrirCaixaSincCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub SuprimentoSincCompletedEventHandler(ByVal sender As Object, ByVal e As SuprimentoSincCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub SangriaSincCompletedEventHandler(ByVal sender As Object, ByVal e As SangriaSincCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravarLancamentoCaixaCegoSincCompletedEventHandler(ByVal sender As Object, ByVal e As GravarLancamentoCaixaCegoSincCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub FecharCaixaSincCompletedEventHandler(ByVal sender As Object, ByVal e As FecharCaixaSincCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaCancelamentoVendaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaCancelamentoVendaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaSerieCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaSerieCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaPreVendaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaPreVendaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaPedidoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaPedidoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaProducaoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaProducaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaGruposCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaGruposCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub BuscaCodigodeBarrasCompletedEventHandler(ByVal sender As Object, ByVal e As BuscaCodigodeBarrasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaProdutosKitCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosKitCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaProdutosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaProdutosLotesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosLotesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaProdutosGertecCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosGertecCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub SetaStatusEmitidoCompletedEventHandler(ByVal sender As Object, ByVal e As SetaStatusEmitidoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub PegaImagemProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaImagemProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaProdutosEstoqueGradeSQLCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosEstoqueGradeSQLCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaProdutosEstoqueGradeCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosEstoqueGradeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ConsultaSQLDatasetCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSQLDatasetCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub PegaCampoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaCampoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaFechamentoCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaFechamentoCaixaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaPreVendasPendentesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPreVendasPendentesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaPreVendaItensCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPreVendaItensCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaItensVendaCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaItensVendaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaPreVendaTitulosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPreVendaTitulosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub DadosClienteCompletedEventHandler(ByVal sender As Object, ByVal e As DadosClienteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaStatusClienteCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaStatusClienteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaLimiteCreditoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaLimiteCreditoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaSaldoDevedorCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaSaldoDevedorCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaSenhaLiberacaoCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaSenhaLiberacaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaNaturezasCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaNaturezasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaCondicoesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCondicoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaClientesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaClientesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaEFDICMS1300CompletedEventHandler(ByVal sender As Object, ByVal e As GravaEFDICMS1300CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaPermissoesUsuarioCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaPermissoesUsuarioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaCaixaAbertoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCaixaAbertoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub AbrirCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As AbrirCaixaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub SuprimentoCompletedEventHandler(ByVal sender As Object, ByVal e As SuprimentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub SangriaCompletedEventHandler(ByVal sender As Object, ByVal e As SangriaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub FecharCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As FecharCaixaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ImprimirFechamentoCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As ImprimirFechamentoCaixaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ImprimirComprovanteValePresenteCompletedEventHandler(ByVal sender As Object, ByVal e As ImprimirComprovanteValePresenteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ImprimirReciboRetiradaCompletedEventHandler(ByVal sender As Object, ByVal e As ImprimirReciboRetiradaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ImprimirTicketTrocaCompletedEventHandler(ByVal sender As Object, ByVal e As ImprimirTicketTrocaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ImprimirNFeCompletedEventHandler(ByVal sender As Object, ByVal e As ImprimirNFeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ImprimirListagemConferenciaCompletedEventHandler(ByVal sender As Object, ByVal e As ImprimirListagemConferenciaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaLayoutPreVendaCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaLayoutPreVendaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaPromocoesAtivasCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPromocoesAtivasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaNumeroDocumentoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaNumeroDocumentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaPrecoTabelaCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPrecoTabelaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub TestaVendaProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As TestaVendaProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub PegaPrecoMinimoProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaPrecoMinimoProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaDadosPosicaoClienteCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaDadosPosicaoClienteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GeraTabelaWebCompletedEventHandler(ByVal sender As Object, ByVal e As GeraTabelaWebCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaFormaPagamentoPixCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaFormaPagamentoPixCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RealizaDevolucaoPixCompletedEventHandler(ByVal sender As Object, ByVal e As RealizaDevolucaoPixCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub AtualizarDadosCFeCompletedEventHandler(ByVal sender As Object, ByVal e As AtualizarDadosCFeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub QuerySQLAtualizaSituacaoTitulosHSVPCompletedEventHandler(ByVal sender As Object, ByVal e As QuerySQLAtualizaSituacaoTitulosHSVPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravarLancamentoCaixaCegoCompletedEventHandler(ByVal sender As Object, ByVal e As GravarLancamentoCaixaCegoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaCaixaCegoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCaixaCegoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub PesquisaCaixaLançamentoCompletedEventHandler(ByVal sender As Object, ByVal e As PesquisaCaixaLançamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaRegrasPromocoesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaRegrasPromocoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaValidadeCertificadoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaValidadeCertificadoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaLicencaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaLicencaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GravaItensPreVendaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaItensPreVendaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaCodValePresenteCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCodValePresenteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaValePresenteCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaValePresenteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificaEmpresaBancoCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaEmpresaBancoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ValidaValorValePresenteCompletedEventHandler(ByVal sender As Object, ByVal e As ValidaValorValePresenteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaValorValePresenteCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaValorValePresenteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub VerificarModuloAtivoCompletedEventHandler(ByVal sender As Object, ByVal e As VerificarModuloAtivoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaCertificadoDigitalCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCertificadoDigitalCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub GerarAssinaturaACCompletedEventHandler(ByVal sender As Object, ByVal e As GerarAssinaturaACCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornoSaldoItemPromocaoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornoSaldoItemPromocaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaCertificadoDigitalCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCertificadoDigitalCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaEmpresaCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaEmpresaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaNaturezaOperacaoEmpresasCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaNaturezaOperacaoEmpresasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaDispositivosPOSGerenciadorCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaDispositivosPOSGerenciadorCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaConfiguradorGeralCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaConfiguradorGeralCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaCidadesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCidadesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaUsuariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaUsuariosGruposCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosGruposCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaUsuariosPermissoesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosPermissoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaUsuariosBancosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosBancosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CarregaNaturezaOperacaoUsuariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaNaturezaOperacaoUsuariosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaVendedoresCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaVendedoresCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub RetornaCreditosAdiantamentosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCreditosAdiantamentosCompletedEventArgs)
    
End Namespace
