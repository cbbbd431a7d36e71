#pragma warning disable 1591

namespace Jalritor.Util.JalritorAppPortal {
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void VerificaConexaoCompletedEventHandler(object sender, VerificaConexaoCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void PegaVersaoAtualCompletedEventHandler(object sender, PegaVersaoAtualCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void GravaVersaoAtualAplicativoCompletedEventHandler(object sender, GravaVersaoAtualAplicativoCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void GravaAcessosCompletedEventHandler(object sender, GravaAcessosCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void PegaCredencialFTPCompletedEventHandler(object sender, PegaCredencialFTPCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void VerificaAtualizacoesCompletedEventHandler(object sender, VerificaAtualizacoesCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void VerificaAtualizacaoAutomaticaCompletedEventHandler(object sender, VerificaAtualizacaoAutomaticaCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void GravaParametroCompletedEventHandler(object sender, GravaParametroCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void IniciaBackupCompletedEventHandler(object sender, IniciaBackupCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void RecebeByteBackupCompletedEventHandler(object sender, RecebeByteBackupCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void FinalizaBackupCompletedEventHandler(object sender, FinalizaBackupCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void GravaErroCompletedEventHandler(object sender, GravaErroCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void StatusMensagensUsuariosCompletedEventHandler(object sender, StatusMensagensUsuariosCompletedEventArgs e);
}

#pragma warning restore 1591
