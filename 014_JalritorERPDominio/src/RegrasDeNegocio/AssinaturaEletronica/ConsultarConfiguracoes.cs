/*
 * Reads electronic-signature configuration data from the database context: the configuration list,
 * one configuration with its token, its message settings, and which token or flags apply to a
 * company or a document key. Each lookup is a LINQ query against the same context that the
 * constructor stores. Methods that return IQueryable do not run until enumerated, so the context
 * must still be alive at that point. When both a company-specific configuration and a shared one
 * with no company match, the company row is put first by sorting CodEmpresas in descending order.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Entidades;
using Jalritor.Util.AppPortal.Entidades;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica
{
    public class ConsultarConfiguracoes
    {
        /// <summary>
        /// Shared by every query; either supplied by the caller or created by the constructor.
        /// </summary>
        DataBaseEntities db;

        public ConsultarConfiguracoes(DataBaseEntities db = null)
        {
            if (db != null) this.db = db;
            else this.db = new DataBaseEntities();
        }


        /// <summary>
        /// Lists all configurations ordered by Cod, each with its company's Descricao, or "" when
        /// no TAB_Empresas row matches CodEmpresas.
        /// </summary>
        public IQueryable<MV_AssinaturaEletronicaConfiguracoes> CarregaDados()
        {
            var list = db.TAB_AssinaturasEletronicasConfiguracoes.OrderBy(conf => conf.Cod);
            return list.Select(conf => new MV_AssinaturaEletronicaConfiguracoes()
            {
                Cod = conf.Cod,
                CodEmpresas = conf.CodEmpresas,
                Empresa = db.TAB_Empresas.Where(emp => emp.Cod == conf.CodEmpresas).Select(emp => emp.Descricao).FirstOrDefault() ?? "",
                Descricao = conf.Descricao
            });
        }

        /// <summary>
        /// Returns null when no configuration has this Cod.
        /// </summary>
        public AssinaturaEletronicaConfiguracoes CarregaDadosConfiguracoes(int cod)
        {
            var list = db.TAB_AssinaturasEletronicasConfiguracoes.Where(conf => conf.Cod == cod).Select(conf => new AssinaturaEletronicaConfiguracoes()
            {
                Cod = conf.Cod,
                CodEmpresas = conf.CodEmpresas,
                Token = conf.Token,
                Descricao = conf.Descricao
            }).FirstOrDefault();

            return list;
        }

        /// <summary>
        /// Null provider, template and integration fields become 0, 0 and false, so callers get
        /// plain values for those fields.
        /// </summary>
        public IQueryable<AssinaturaEletronicaConfiguracoesMensagens> CarregaDadosConfiguracoesMensagens(int codAssinaturasEletronicasConfiguracoes)
        {
            var list = db.TAB_AssinaturasEletronicasConfiguracoesMensagens.Where(conf => conf.CodAssinaturasEletronicasConfiguracoes == codAssinaturasEletronicasConfiguracoes).Select(conf => new AssinaturaEletronicaConfiguracoesMensagens()
            {
                IdPasta = conf.IdPasta,
                CodAssinaturasEletronicasConfiguracoes = conf.CodAssinaturasEletronicasConfiguracoes,
                CodConfiguradorProvedores = conf.CodConfiguradorProvedores ?? 0,
                CodTemplatesMensagens = conf.CodTemplatesMensagens ?? 0,
                IntegraTipoDocumento = conf.IntegraTipoDocumento ?? false,
                TipoDocumentoIntegrar = conf.TipoDocumentoIntegrar,
                MensagemSolicitacaoAssinatura = conf.MensagemSolicitacaoAssinatura,
                AssuntoSolicitacaoAssinatura = conf.AssuntoSolicitacaoAssinatura,
                DestinatariosSolicitacaoAssinatura = conf.DestinatariosSolicitacaoAssinatura,
                ValidadeSolicitacaoAssinatura = conf.ValidadeSolicitacaoAssinatura,
                EnviarSolicitacaoAssinaturaWhatsApp = conf.EnviarSolicitacaoAssinaturaWhatsApp,
                EnviarDocumentoUnico = conf.EnviarDocumentoUnico
            });
            return list;
        }


        /// <summary>
        /// Shared rows have CodEmpresas null or 0. With rows (5, token A) and (null, token B),
        /// codEmpresas 5 gives A and 7 gives B. Returns null when neither kind exists.
        /// </summary>
        public string RetornaToken(int codEmpresas)
        {
            return db.TAB_AssinaturasEletronicasConfiguracoes.Where(conf => conf.CodEmpresas == codEmpresas || (conf.CodEmpresas ?? 0) == 0).OrderByDescending(conf => conf.CodEmpresas).Select(conf => conf.Token).FirstOrDefault();
        }

        /// <summary>
        /// Pairs each configuration with the documents of its company, or with every document when
        /// its CodEmpresas is null; here 0 is not treated as shared. The pairs are filtered by key,
        /// and the company-specific token is preferred.
        /// </summary>
        public string RetornaTokenChaveDocumento(string chaveDocumento)
        {
            var list = db.TAB_AssinaturasEletronicasConfiguracoes.SelectMany(conf => db.TAB_AssinaturasEletronicasDocumentos.Where(doc => doc.CodEmpresas == conf.CodEmpresas ||
                                                                                            conf.CodEmpresas == null), (conf, doc) => new { conf, doc }).Where(doc => doc.doc.ChaveDocumento == chaveDocumento).OrderByDescending(conf => conf.conf.CodEmpresas).Select(conf => conf.conf.Token).FirstOrDefault();

            return list;
        }

        /// <summary>
        /// With no document for the key, FirstOrDefault yields the enum's zero value rather than
        /// failing.
        /// </summary>
        public Enumerados.TipoDocumentoOrigem RetornaTipoDocumentoOrigem(string chaveDocumento)
        {
            var origemDocumento = db.TAB_AssinaturasEletronicasDocumentos.Where(doc => doc.ChaveDocumento == chaveDocumento)
                                                                .Select(doc => doc.TipoDocumentoOrigem).FirstOrDefault();

            return origemDocumento;
        }

        /// <summary>
        /// True if any message setting for this document type is enabled and has a folder (IdPasta
        /// above 0), whatever the company.
        /// </summary>
        public bool VerificaConfiguracaoAssinaturaEletronica(Enumerados.TipoDocumentoIntegrar tipoDocumentoIntegrar)
        {
            return db.TAB_AssinaturasEletronicasConfiguracoesMensagens.Any(conf =>
                    conf.IntegraTipoDocumento == true && conf.IdPasta > 0 && conf.TipoDocumentoIntegrar == tipoDocumentoIntegrar);
        }

        /// <summary>
        /// &amp;&amp; binds tighter than ||, so this is true when an enabled setting with a folder
        /// exists for CanhotosNF or for Duplicatas.
        /// </summary>
        public bool VerificaConfiguracaoAssinaturaEletronicaCanhotosNFDuplicatas()
        {
            return db.TAB_AssinaturasEletronicasConfiguracoesMensagens.Any(conf =>
                                                conf.IntegraTipoDocumento == true && conf.IdPasta > 0 && conf.TipoDocumentoIntegrar == Enumerados.TipoDocumentoIntegrar.CanhotosNF ||
                                                conf.IntegraTipoDocumento == true && conf.IdPasta > 0 && conf.TipoDocumentoIntegrar == Enumerados.TipoDocumentoIntegrar.Duplicatas);
        }
        /// <summary>
        /// Reads the EnviarDocumentoUnico flag of the enabled Duplicatas message setting that
        /// applies to the company, joined through its configuration's Cod.
        /// </summary>
        public bool VerificaConfiguracaoEnvioDocumentoUnicoDuplicatas(int codEmpresa)
        {
            // Descending order puts the company's own row ahead of the shared null row. With no
            // match, or a null flag, the result is false.
            var verifica = db.TAB_AssinaturasEletronicasConfiguracoes.Join(db.TAB_AssinaturasEletronicasConfiguracoesMensagens
                , conf => conf.Cod, aecm => aecm.CodAssinaturasEletronicasConfiguracoes , (conf, aecm) => new { conf, aecm })
                .Where(aecm => (aecm.conf.CodEmpresas == codEmpresa || aecm.conf.CodEmpresas == null)
                && aecm.aecm.IntegraTipoDocumento == true && aecm.aecm.IdPasta > 0 && aecm.aecm.TipoDocumentoIntegrar == Enumerados.TipoDocumentoIntegrar.Duplicatas)
                .OrderByDescending(aecm => aecm.conf.CodEmpresas)
                .Select(aecm => aecm.aecm.EnviarDocumentoUnico).FirstOrDefault();

            return verifica.GetValueOrDefault();
        }
        /// <summary>
        /// Same lookup as the Duplicatas version, for Receituarios: the company's own configuration
        /// wins over a shared one, and no match or a null flag gives false.
        /// </summary>
        public bool VerificaConfiguracaoEnvioDocumentoUnicoReceituarios(int codEmpresa)
        {
            var verifica = db.TAB_AssinaturasEletronicasConfiguracoes.Join(db.TAB_AssinaturasEletronicasConfiguracoesMensagens
                , conf => conf.Cod, aecm => aecm.CodAssinaturasEletronicasConfiguracoes, (conf, aecm) => new { conf, aecm })
                .Where(aecm => (aecm.conf.CodEmpresas == codEmpresa || aecm.conf.CodEmpresas == null)
                && aecm.aecm.IntegraTipoDocumento == true && aecm.aecm.IdPasta > 0 && aecm.aecm.TipoDocumentoIntegrar == Enumerados.TipoDocumentoIntegrar.Receituarios)
                .OrderByDescending(aecm => aecm.conf.CodEmpresas)
                .Select(aecm => aecm.aecm.EnviarDocumentoUnico).FirstOrDefault();

            return verifica.GetValueOrDefault();
        }

    }
}
