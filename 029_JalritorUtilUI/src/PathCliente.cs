/*
 * Builds the folder and file paths where one client's files are kept, keyed by the client code
 * given to the constructor. No method touches the disk; each one only formats strings. Most pair a
 * Folder method with a File method, and a third method joins them, as Logo, Produto,
 * UsuarioImagemPerfil and the LMS images do. The only state is the client code, fixed once the
 * constructor has checked that it is positive. Three roots occur, "../", "~/../" and "../../", and
 * the NFSe paths use backslashes, with Virtual variants that switch them to forward slashes.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Telerik.Web.UI;
using System.Web.UI.WebControls;
using AjaxControlToolkit;
using System.Linq.Expressions;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.Util.UI
{
public class PathCliente
{
    /// <summary>
    /// Client code written as a folder or file-name part in most paths below; only the constructor
    /// sets it.
    /// </summary>
    private int CodigoCliente = 0;

    public PathCliente(int CodigoCliente)
    {
        // Zero and negative codes throw here, so no instance can ever produce a path such as
        // "../0/".
        if (!(CodigoCliente > 0))
            throw new RegraDeNegocioException("Código do Cliente não informado para identificar a pasta de arquivos do cliente! Entre em contato com o suporte");

        this.CodigoCliente = CodigoCliente;
    }

    public string Path_Temp()
    {
        // Relative and shared by all clients, since it holds no client code; the download, version
        // and bank file paths are built on it.
        string diretorio = "..\\Temp";
        return diretorio;
    }

    public string Path_Temp_DownloadVersao()
    {
        string diretorio = String.Format(@"{0}\DownloadVersao", Path_Temp());
        return diretorio;
    }

    public string Path_Temp_DesconpactaVersao()
    {
        // Nests under the download folder, giving ..\Temp\DownloadVersao\Versao.
        string diretorio = String.Format(@"{0}\Versao", Path_Temp_DownloadVersao());
        return diretorio;
    }

    public string Path_Cliente()
    {
        // The tilde is ASP.NET's application-root marker and ".." climbs above it, so client 42
        // gives ~\..\42. The backslashes carry into every path built on this one.
        string diretorio = String.Format(@"~\..\{0}", CodigoCliente);
        return diretorio;
    }

    /// <summary>
    /// Subpasta de Path_Cliente para o armazenamento de arquivos específicos apenas dos serviços dos clientes
    /// </summary>
    public string Path_ClienteBackupDataBase()
    {
        // Client 42 gives ~\..\42\BackupDataBase.
        string diretorio = String.Format(@"{0}\BackupDataBase", Path_Cliente());
        return diretorio;
    }

    public string CertificadoDigitalFolder()
    {
        // Not per client: all certificates share this folder and are kept apart by the client code
        // in the file name.
        string diretorio = "bin/";
        return diretorio;
    }

    public string CertificadoDigitalFile(int CodEmpresa)
    {
        // Client 42 with company 3 gives certi_42_3.pfx.
        string nomeArquivo = String.Format("certi_{0}_{1}.pfx", CodigoCliente, CodEmpresa);
        return nomeArquivo;
    }

    public string CertificadoDigital(int CodEmpresa)
    {
        // The folder ends with a slash, so the parts join directly: ~/bin/certi_42_3.pfx.
        string path = String.Format("~/{0}{1}", CertificadoDigitalFolder(), CertificadoDigitalFile(CodEmpresa));
        return path;
    }

    public string LogoFolder()
    {
        // Client root with a trailing slash, so a file name can be appended straight after it.
        string diretorio = String.Format("../{0}/", CodigoCliente);
        return diretorio;
    }

    public string LogoFile(int CodEmpresa, TamanhoLogoEmpresa tamanho)
    {
        string nomeArquivo;

        // The Normal size gets no suffix (Logo_3.jpg). Any other size appends the id that
        // EnumHelper returns for that enum value, giving Logo_3_{id}.jpg.
        if (tamanho == TamanhoLogoEmpresa.Normal)
            nomeArquivo = String.Format("Logo_{0}.jpg", CodEmpresa);
        else
            nomeArquivo = String.Format("Logo_{0}_{1}.jpg", CodEmpresa, Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<TamanhoLogoEmpresa>(tamanho));

        return nomeArquivo;
    }

    public string Logo(int CodEmpresa, TamanhoLogoEmpresa tamanho)
    {
        // Client 42, company 3, Normal size gives ../42/Logo_3.jpg.
        string path = String.Format("{0}{1}", LogoFolder(), LogoFile(CodEmpresa, tamanho));
        return path;
    }

    public string LogoPrefeituraFolder()
    {
        // Same folder as LogoFolder, so LogoPrefeitura_ files sit beside the Logo_ files in the
        // client root and differ only by prefix.
        string diretorio = String.Format("../{0}/", CodigoCliente);
        return diretorio;
    }

    public string LogoPrefeituraFile(int CodEmpresa)
    {        
        string nomeArquivo = String.Format("LogoPrefeitura_{0}.jpg", CodEmpresa);        
        return nomeArquivo;
    }

    public string LogoPrefeitura(int CodEmpresa)
    {
        string path = String.Format("{0}{1}", LogoPrefeituraFolder(), LogoPrefeituraFile(CodEmpresa));
        return path;
    }

    public string UsuarioFolder(int CodUsuario)
    {
        // Each user gets a subfolder named by its code, for example ../42/Usuario/7/.
        string diretorio = String.Format("../{0}/Usuario/{1}/", CodigoCliente, CodUsuario);
        return diretorio;
    }

    public string UsuarioImagemPerfilFile(int CodUsuario)
    {
        string nomeArquivo = String.Format("ImagemPerfil_{0}.jpg", CodUsuario);

        return nomeArquivo;
    }

    public string UsuarioImagemPerfil(int CodUsuario)
    {
        // User 7 gives ../42/Usuario/7/ImagemPerfil_7.jpg. The user code appears twice, once as
        // the folder and once in the name.
        string path = String.Format("{0}{1}", UsuarioFolder(CodUsuario), UsuarioImagemPerfilFile(CodUsuario));
        return path;
    }

    public string ProdutoFolder(int CodProduto)
    {
        string diretorio = String.Format("../{0}/Produtos/{1}/", CodigoCliente, CodProduto);
        return diretorio;
    }

    public string ProdutoFile(int CodProduto, int CodProdutoImagem, TamanhoLogoProduto tamanho)
    {
        string nomeArquivo;

        // Same suffix rule as LogoFile. Both the product code and the image code go into the name,
        // so several images of one product share its folder: Produto_5_1.jpg, Produto_5_2.jpg.
        if (tamanho == TamanhoLogoProduto.Normal)
            nomeArquivo = String.Format("Produto_{0}_{1}.jpg", CodProduto, CodProdutoImagem);
        else
            nomeArquivo = String.Format("Produto_{0}_{1}_{2}.jpg", CodProduto, CodProdutoImagem, Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<TamanhoLogoProduto>(tamanho));

        return nomeArquivo;
    }

    public string Produto(int CodProduto, int CodProdutoImagem, TamanhoLogoProduto tamanho)
    {
        // Product 5, image 2, Normal size gives ../42/Produtos/5/Produto_5_2.jpg.
        string path = String.Format("{0}{1}", ProdutoFolder(CodProduto), ProdutoFile(CodProduto, CodProdutoImagem, tamanho));
        return path;
    }

    public string ProdutoAgrotoxicoFichaEmergenciaFolder(int codProdutos)
    {
        string diretorio = String.Format("../{0}/ProdutosAgrotoxicos/{1}/FichaEmergencia/", CodigoCliente, codProdutos);
        return diretorio;
    }

    public string OrdemServicoFolder(int CodOrdemServico)
    {
        string diretorio = String.Format("../{0}/OrdemServico/{1}/", CodigoCliente, CodOrdemServico);
        return diretorio;
    }

    public string ContratosFolder(int codContratos)
    {        
        return String.Format("../{0}/Contratos/{1}/", CodigoCliente, codContratos);
    }

    public string ContratosModelosFolder()
    {
        return String.Format("../{0}/ContratosModelos/", CodigoCliente);
    }

    public string PagamentosFolder(int CodFinanceiroTitulosPagamentos)
    {
        return String.Format("../{0}/TitulosPagamentos/{1}/", CodigoCliente, CodFinanceiroTitulosPagamentos);
    }

    public string TitulosFolder(int codFinanceiroTitulos)
    {
        return String.Format("../{0}/Titulos/{1}/", CodigoCliente, codFinanceiroTitulos);
    }
        
    public string BancosCaixaFolder(int codFinanceiroBancosCaixaArquivos)
    {
        // Unlike its sibling folders, this one ends without a slash (../42/BancosCaixa/9), so a
        // file name needs its own separator.
        return String.Format("../{0}/BancosCaixa/{1}", CodigoCliente, codFinanceiroBancosCaixaArquivos);
    }

    /// <summary>
    /// One folder for the whole client, not one per record.
    /// </summary>
    public string ChequesFolder()
    {
        return String.Format("../{0}/Cheques/", CodigoCliente);
    }

    public string PedidosFolder(int codPedidos)
    {
        return String.Format("../{0}/Pedidos/{1}/", CodigoCliente, codPedidos);
    }

    public string PreVendaFolder(int codPreVendas)
    {
        return String.Format("../{0}/PreVendas/{1}/", CodigoCliente, codPreVendas);
    }

    public string NotasFolder(int codNotas)
    {
        // App-rooted with ~/../, while most folders here start with a plain ../, which is resolved
        // from wherever the path is used.
        return String.Format("~/../{0}/NF/{1}/", CodigoCliente, codNotas);
    }

    public string NotasFolderTemp(int CodUsuarios)
    {
        // Per-user scratch area under NF/Temp, keyed by user code rather than note code:
        // ~/../42/NF/Temp/7/.
        return String.Format("~/../{0}/NF/Temp/{1}/", CodigoCliente, CodUsuarios);
    }

    public string Path_NFSe()
    {
        // Base of every NFSe path. It inherits the backslash, app-rooted form of Path_Cliente:
        // ~\..\42\NFSe.
        string diretorio = String.Format(@"{0}\NFSe", Path_Cliente());
        return diretorio;
    }

    public string Path_NFSeAssinadasLotes(DateTime DataEmissao)
    {
        // The format "yyyyMM" gives year and month. A March 2024 issue
        // goes to "...\Assinadas\Lotes\202403", so NFSe files are split per month.
        string AnoMes = DataEmissao.ToString("yyyyMM");
        string diretorio = String.Format(@"{0}\Assinadas\Lotes\{1}", Path_NFSe(), AnoMes);
        return diretorio;
    }

    public string Path_NFSeAssinadasConsulta()
    {
        string diretorio = String.Format(@"{0}\Assinadas\Consulta", Path_NFSe());
        return diretorio;
    }

    public string Path_NFSeDistribuicao(DateTime DataEmissao)
    {
        // Uses the same yyyyMM month folder as the signed batches, but under Distribuicao.
        string AnoMes = DataEmissao.ToString("yyyyMM");
        string diretorio = String.Format(@"{0}\Distribuicao\{1}", Path_NFSe(), AnoMes);
        return diretorio;
    }

    public string Path_NFSeDistribuicao_Virtual(DateTime DataEmissao)
    {
        // Swaps every backslash for a slash. For example, ~\..\42\NFSe\Distribuicao\202403 becomes
        // ~/../42/NFSe/Distribuicao/202403.
        string diretorio = Path_NFSeDistribuicao(DataEmissao).Replace(@"\", "/");
        return diretorio;
    }

    public string Path_NFSeCanceladas(DateTime DataEmissao)
    {
        string AnoMes = DataEmissao.ToString("yyyyMM");
        // Cancelled notes go inside the month folder, so Path_NFSeDistribuicao for the same date
        // is their parent.
        string diretorio = String.Format(@"{0}\Distribuicao\{1}\Canceladas", Path_NFSe(), AnoMes);
        return diretorio;
    }

    public string Path_NFSeDanfse(DateTime DataEmissao)
    {
        string AnoMes = DataEmissao.ToString("yyyyMM");
        string diretorio = String.Format(@"{0}\Danfse\{1}", Path_NFSe(), AnoMes);
        return diretorio;
    }

    public string Path_NFSeDanfse_Virtual(DateTime DataEmissao)
    {
        // Same backslash-to-slash swap as Path_NFSeDistribuicao_Virtual, applied to the Danfse
        // month folder.
        string diretorio = Path_NFSeDanfse(DataEmissao).Replace(@"\", "/");
        return diretorio;
    }

    public string Path_NFSeDanfseCanceladas(DateTime DataEmissao, int CodCliente = 0)
    {
        string AnoMes = DataEmissao.ToString("yyyyMM");
        // Mirrors Path_NFSeCanceladas under Danfse; the month comes only from DataEmissao.
        string diretorio = String.Format(@"{0}\Danfse\{1}\Canceladas", Path_NFSe(), AnoMes);
        return diretorio;
    }    

    public string RemessaBancariaFolder()
    {
        // Path_Temp is turned to forward slashes and the client code is added after it, giving
        // ../Temp/42/RemessaBancaria. Here the client folder lives inside the shared temp folder.
        return String.Format("{0}/{1}/RemessaBancaria", Path_Temp().Replace("\\","/"), CodigoCliente);
    }

    public string RemessaBancaria(int CodBanco)
    {
        // Bank 1 gives ../Temp/42/RemessaBancaria/1, with no trailing slash.
        return String.Format("{0}/{1}", RemessaBancariaFolder(), CodBanco);
    }

    public string RetornoBancarioFolder()
    {
        // Same layout as RemessaBancariaFolder, under RetornoBancario instead.
        return String.Format("{0}/{1}/RetornoBancario", Path_Temp().Replace("\\", "/"), CodigoCliente);
    }

    public string RetornoBancario(int CodBanco)
    {
        return String.Format("{0}/{1}", RetornoBancarioFolder(), CodBanco);
    }

    public string RastreabilidadeLaudosVisitasFolder(int codLaudosVisitas)
    {
        // Climbs two levels (../../42/...), while RastreabilidadeLaudosVisitasFolderImpressao
        // climbs one. They name the same subpath from different starting depths.
        string diretorio = String.Format("../../{0}/Rastreabilidade/LaudosVisitas/{1}/", CodigoCliente, codLaudosVisitas);
        return diretorio;
    }

    public string RastreabilidadeLaudosVisitas(int codLaudosVisitas, string nomeArquivo)
    {
        // Plain concatenation: the folder's trailing slash separates it from nomeArquivo, which is
        // appended unchecked.
        string diretorio = RastreabilidadeLaudosVisitasFolder(codLaudosVisitas) + nomeArquivo;
        return diretorio;
    }

    public string RastreabilidadeLaudosVisitasFolderImpressao(int codLaudosVisitas)
    {
        string diretorio = String.Format("../{0}/Rastreabilidade/LaudosVisitas/{1}/", CodigoCliente, codLaudosVisitas);
        return diretorio;
    }

    /// <summary>
    /// Private overload without the year. It is the base for the public DateTime overload below.
    /// </summary>
    private string LivroCaixaDigitalProdutorRuralFolder()
    {
        string diretorio = String.Format("../{0}/LivroCaixaDigitalProdutorRural", CodigoCliente);
        return diretorio;
    }

    public string LivroCaixaDigitalProdutorRuralFolder(DateTime DataInicial)
    {
        // Only the year of DataInicial counts, padded to four digits. Any date in 2024 gives
        // ../42/LivroCaixaDigitalProdutorRural/2024, with no trailing slash.
        string diretorio = String.Format("{0}/{1}", LivroCaixaDigitalProdutorRuralFolder(), DataInicial.Year.ToString("0000"));
        return diretorio;
    }

    public string LivroCaixaDigitalProdutorRuralFile(string CPF)
    {        
        // CPF is inserted exactly as given, punctuation included if the caller passes any.
        string nomeArquivo = String.Format("LCDPR_CPF_{0}.txt", CPF);
        return nomeArquivo;
    }

    private string ArquivoDigitalRessarcimentoComplementoICMSSTFolder()
    {
        string diretorio = String.Format("../{0}/ArquivoDigitalRessarcimentoComplementoICMSST", CodigoCliente);
        return diretorio;
    }

    public string ArquivoDigitalRessarcimentoComplementoICMSSTFolder(string MesAno)
    {
        // Substring(2) drops the first two characters of MesAno, so "032024" becomes the folder
        // "2024". A string shorter than two characters throws ArgumentOutOfRangeException, and a
        // null one throws NullReferenceException.
        string diretorio = String.Format("{0}/{1}", ArquivoDigitalRessarcimentoComplementoICMSSTFolder(), MesAno.Substring(2));
        return diretorio;
    }

    public string ArquivoDigitalRessarcimentoComplementoICMSSTFile(string CNPJ, string MesAno)
    {
        // The file name keeps the whole MesAno, unlike the folder. CNPJ "123" with "032024" gives
        // ADRC-ST_CNPJ123_032024.txt.
        string nomeArquivo = String.Format("ADRC-ST_CNPJ{0}_{1}.txt", CNPJ, MesAno);
        return nomeArquivo;
    }

    public string LMSCursoFolder(int CodCurso)
    {
        // Course base folder without a trailing slash, so the methods below add their own "/":
        // ../42/LMS/Cursos/8.
        string nomeArquivo = String.Format("../{0}/LMS/Cursos/{1}", CodigoCliente, CodCurso);
        return nomeArquivo;
    }

    public string LMSLogoCursoFolder(int CodCurso)
    {
        string nomeArquivo = String.Format("{0}/Imagens/Logo/", LMSCursoFolder(CodCurso));
        return nomeArquivo;
    }

    public string LMSLogoCursoFile(int CodCurso)
    {
        string nomeArquivo = String.Format("Logo_{0}.jpg", CodCurso);
        return nomeArquivo;
    }

    public string LMSLogoCurso(int CodCurso)
    {
        // Course 8 gives ../42/LMS/Cursos/8/Imagens/Logo/Logo_8.jpg.
        string nomeArquivo = String.Format("{0}{1}",  LMSLogoCursoFolder(CodCurso), LMSLogoCursoFile(CodCurso));
        return nomeArquivo;
    }

    public string LMSCapaCursoFolder(int CodCurso)
    {
        string nomeArquivo = String.Format("{0}/Imagens/Capa/", LMSCursoFolder(CodCurso));
        return nomeArquivo;
    }

    public string LMSCapaCursoFile(int CodCurso)
    {
        string nomeArquivo = String.Format("Capa_{0}.jpg", CodCurso);
        return nomeArquivo;
    }

    public string LMSCapaCurso(int CodCurso)
    {
        // Course 8 gives ../42/LMS/Cursos/8/Imagens/Capa/Capa_8.jpg.
        string nomeArquivo = String.Format("{0}{1}",  LMSCapaCursoFolder(CodCurso), LMSCapaCursoFile(CodCurso));
        return nomeArquivo;
    }

    public string LMSAtividadeFolder(int CodCurso, int CodAtividade)
    {
        // Activities nest inside their course: course 8 with activity 3 gives
        // ../42/LMS/Cursos/8/Atividades/3/.
        string nomeArquivo = String.Format("{0}/Atividades/{1}/", LMSCursoFolder(CodCurso),CodAtividade);
        return nomeArquivo;
    }

    public string LMSRecursoFolder(int CodCurso, int CodRecurso)
    {
        string nomeArquivo = String.Format("{0}/Recursos/{1}/", LMSCursoFolder(CodCurso), CodRecurso);
        return nomeArquivo;
    }

    public string GeradorRelatoriosArquivoFolder(int codGeradorRelatorios)
    {
        string nomeArquivo = String.Format("../{0}/GeradorRelatorios/{1}/",  CodigoCliente, codGeradorRelatorios);
        return nomeArquivo;
    }

    public string GeradorRelatoriosReportViewer(int codGeradorRelatorios)
    {
        // Keyed by the same code as GeradorRelatoriosArquivoFolder, but it points at a separate
        // tree, ModeloImpressao.
        string nomeArquivo = String.Format("../{0}/ModeloImpressao/{1}/", CodigoCliente, codGeradorRelatorios);
        return nomeArquivo;
    }

    public string CRMProjetosArquivos(int codProjetos)
    {
        // Uses the two-level ../../ root, while the other CRM paths below are app-rooted with
        // ~/../.
        return String.Format("../../{0}/CRM/Projetos/{1}/Arquivos/", CodigoCliente, codProjetos);
    }

    public string CRMAtividadesImagens(int codAtividades)
    {
        return String.Format("~/../{0}/CRM/Atividades/{1}/Imagens/", CodigoCliente, codAtividades);
    }

    public string CRMBibliotecaImagens(int codBiblioteca)
    {
        return String.Format("~/../{0}/CRM/Bibliotecas/{1}/Imagens/", CodigoCliente, codBiblioteca);
    }

    public string CRMBibliotecaAnexos(int codBiblioteca)
    {
        return String.Format("~/../{0}/CRM/Bibliotecas/{1}/Anexos/", CodigoCliente, codBiblioteca);
    }

    public string CRMAtividadesArquivos(int codAtividades)
    {
        return String.Format("~/../{0}/CRM/Atividades/{1}/Anexos/", CodigoCliente, codAtividades);
    }

    public string CRMAtividadesArquivosTemp(int codUsuarios)
    {
        // Keyed by user, not by activity, so each user has one temporary attachment area.
        return String.Format("~/../{0}/CRM/Atividades/Temp/{1}/Anexos/", CodigoCliente, codUsuarios);
    }

    public string RomaneiosFolder(int CodRomaneio)
    {
        // The romaneio folder already ends in Imagens/.
        string nomeArquivo = String.Format("../{0}/Romaneios/{1}/Imagens/",CodigoCliente, CodRomaneio);
        return nomeArquivo;
    }
    
    public string ContratosGraosFolder(int codContratosGraos)
    {
        return String.Format("../{0}/ContratosGraos/{1}/", CodigoCliente, codContratosGraos);
    }

    public string ContratosGraosCPRFolder(int codContratosGraosCPR)
    {
        return String.Format("../{0}/ContratosGraosCPR/{1}/", CodigoCliente, codContratosGraosCPR);
    }

    public string ArquivosProvedoresContatos(int codProvedoresContatosContatos)
    {
        return String.Format("~/../{0}/MensagensContatos/{1}/Arquivos/", CodigoCliente, codProvedoresContatosContatos);
    }
}
}
