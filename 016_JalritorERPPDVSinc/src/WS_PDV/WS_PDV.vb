' Client-side proxy for a SOAP web service reached over HTTP; it inherits SoapHttpClientProtocol,
' so the endpoint address, credentials and SOAP transport are handled by that base class. The
' constructor reads the endpoint address from application settings. The shadowed Url and
' UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly flag. Through that
' flag, default credentials switched on for a local address are switched off again when the
' address moves elsewhere, unless a caller chose the credential setting. One SendOrPostCallback
' field per service operation, plus completion events, sit beside that state for asynchronous
' calls.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WS_PDVSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these fields is typed as SendOrPostCallback, the delegate that
        ''' SynchronizationContext.Post takes to run a completion step on a captured context; each
        ''' is named after one service operation.
        ''' </summary>
        Private GravaCupomPDVOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizaCupomPDVOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaCancelamentoVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaCancelamentoCupomOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaBancosCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExcluiBancosCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaTituloOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExcluiTituloOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelaCupomOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelaPreVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaPreVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaConexaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaDataHoraOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaEventoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaImagemProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaVencimentoFaturamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaSenhaFuncionarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaSaldoBancoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TransferenciaEntreBancosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RelatorioHTMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DadosClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaAliquotasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaVendedoresOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaNaturezasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaBandeirasCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCentrosCustoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosEstoqueGradeSQLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaClientesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaEmpresasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaBancosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCidadesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPreVendasPendentesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPreVendaItensOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPreVendaTitulosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TestaNaturezaPrazoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetaStatusEmitidoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaCidadesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaUsuariosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaClientesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaClientesCentrosCustoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaFuncionariosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaICMUFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaNaturezasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaBandeirasCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaBancosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaCentrosCustoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaProdutosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaCodigoBarraOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaEstoqueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaPrecosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaRegrasPromocoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaProdutosGradeTiposOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaReducaoZOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaFechamentoCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaReducaoZOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaClienteAlternativoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaLimiteCreditoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaStatusClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaSenhaLiberacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaDadosNotaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaTransportadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultaSQLDatasetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaCampoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosGertecOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaSPEDECFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaLogAtualizacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaAtualizacoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExcluiPreVendaAutomaticaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaRegrasPromocoesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Tells whether UseDefaultCredentials was chosen by a caller rather than by the
        ''' constructor's local-address branch. While it is False, the Url setter may clear default
        ''' credentials when the address moves away from a local one. The constructor sets it on
        ''' both branches.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowing Url setter below, not straight to the
            ' base property, so the credential check already applies here.
            Me.Url = Global.Jalritor.ERP.PDVSinc.My.MySettings.Default.Jalritor_ERP_PDVSinc_WS_PDV_WS_PDV
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must follow the previous line, because the shadowing UseDefaultCredentials
                ' setter has just set the flag to True. Resetting it to False marks the
                ' credentials as an automatic choice that a later Url change may undo. Without it,
                ' a move to a remote address would keep default credentials on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a non-local starting address the flag is True, so the Url setter never
                ' touches credentials afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base Url only for references typed as this class; an assignment
        ''' through a base-typed reference skips this setter and its credential reset.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local, the credentials
                ' were not chosen by a caller, and the new address is not local. Example:
                ' constructed with a local address gives UseDefaultCredentials True and the flag
                ' False; setting Url to a remote address then turns credentials off. If the caller
                ' had set UseDefaultCredentials itself, the flag is True and the credentials stay
                ' as set.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes MyBase directly so the flag stays False; going through
                    ' Me.UseDefaultCredentials would mark the change as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored only after the check, since the check compares the old
                ' base address with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowing makes every assignment through this type record that the credential choice was
        ''' made deliberately.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once True, the flag stays True for the object's life, because only the
                ' constructor ever sets it to False; after that, later Url changes leave the
                ' credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GravaCupomPDVCompleted As GravaCupomPDVCompletedEventHandler
        
        '''<remarks/>
        Public Event AtualizaCupomPDVCompleted As AtualizaCupomPDVCompletedEventHandler
        
        '''<remarks/>
        Public Event GravaCancelamentoVendaCompleted As GravaCancelamentoVendaCompletedEventHandler
        
    End Class
    
End Namespace
