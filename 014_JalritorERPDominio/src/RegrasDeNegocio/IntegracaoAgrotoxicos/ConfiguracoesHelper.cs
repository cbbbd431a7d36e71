/*
 * Builds the integration settings object for one of three agrochemical services (SISDEV, SIGEN,
 * SIDAGO) from the company table and, for SIGEN, also from the technician table. The single method
 * picks a company by code or, when no code is given, any company whose environment type for that
 * service is above zero. It then copies the environment type and any credentials into the result.
 * The strict checks on the environment type and company credentials run only when a positive
 * company code is supplied. A missing required setting ends in a plain Exception with a Portuguese
 * message, and the integration classes pass the result straight to the service client.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos
{
    using Integracoes = Jalritor.Integracoes;
    /// <summary>
    /// Classe auxiliar para configurações querys EntityFramework
    /// </summary>
    static class ConfiguracoesHelper
    {
        /// <summary>
        /// Carregas configurações para integração agrotoxico.
        /// </summary>
        /// <param name="db">Não é obrigatório.</param>
        /// <param name="tipoIntegracao">É obrigatório.</param>
        /// <param name="codEmpresas">Não é obrigatório.</param>
        /// <param name="codTecnico">Não é obrigatório.</param>
        internal static Integracoes.Agrotoxicos.Entidades.Configuracoes CarregaConfiguracoes(DataBaseEntities db, RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao, int? codEmpresas = null, int? codTecnico = null)
        {
            // With no context given, a new DataBaseEntities is created here and used for the
            // queries below; it is not handed back to the caller.
            if (db == null)
                db = new DataBaseEntities();

            // The result starts empty, so a TipoIntegracao value outside the three cases below
            // leaves the switch and this empty object is returned unchanged.
            var ret = new Integracoes.Agrotoxicos.Entidades.Configuracoes();

            // Each case maps the domain enum to the integration library's enum of the same name,
            // because the two are distinct types.
            switch (tipoIntegracao)
            {
                case TipoIntegracao.SISDEV:

                    ret.TipoIntegracao = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoIntegracao.SISDEV;

                    //carrega configuracao empresa.
                    var empSisdev = db.TAB_Empresas.Where(emp => codEmpresas == null ? emp.TipoAmbienteSISDEV > 0 : emp.Cod == codEmpresas).Select(emp => new
                    {
                        emp.Cod,
                        emp.Descricao,
                        emp.TipoAmbienteSISDEV,
                        emp.HashAcessoSISDEV
                    }).FirstOrDefault();

                    // The query filter has two modes: a null codEmpresas matches companies with
                    // TipoAmbienteSISDEV above 0, otherwise only the company with that exact Cod
                    // matches. Null here means no row matched in the chosen mode.
                    if (empSisdev == null)
                        throw new Exception("Tipo de ambiente integração SISDEV, não configurado no cadastro da empresa.");

                    // The environment type is copied even when it is zero; the zero check below
                    // runs only for a positive company code.
                    ret.TipoAmbiente = empSisdev.TipoAmbienteSISDEV;

                    // A null codEmpresas makes this lifted comparison false, and a code of 0 or
                    // below is false too, so both skip these checks. For example, codEmpresas 5
                    // with TipoAmbienteSISDEV 0 throws, while codEmpresas null can only match
                    // companies whose value is above 0.
                    if (codEmpresas > 0)
                    {
                        if (empSisdev.TipoAmbienteSISDEV == 0)
                            throw new Exception("Tipo de ambiente integração SISDEV, não configurado no cadastro da empresa [" + empSisdev.Descricao + "].");

                        // The SISDEV hash is only validated here and is not copied into the
                        // result.
                        if (string.IsNullOrWhiteSpace(empSisdev.HashAcessoSISDEV))
                            throw new Exception($"Hash de Acesso do SISDEV, não configurado no cadastro da empresa [" + empSisdev.Descricao + "].");
                    }

                    break;
                case TipoIntegracao.SIGEN:

                    ret.TipoIntegracao = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoIntegracao.SIGEN;

                    //Carregas configuração empresa.
                    var empConfig = db.TAB_Empresas.Where(emp => codEmpresas == null ? emp.TipoAmbienteSIGEN > 0 : emp.Cod == codEmpresas).Select(emp => new
                    {
                        emp.Cod,
                        emp.Descricao,
                        emp.TipoAmbienteSIGEN,
                        emp.UsuarioResponsavelLegalSIGEN,
                        emp.SenhaResponsavelLegalSIGEN
                    }).FirstOrDefault();

                    // Same two-mode lookup as the SISDEV case, using TipoAmbienteSIGEN.
                    if (empConfig == null)
                        throw new Exception("Tipo de ambiente integração SIGEN+, não configurado no cadastro da empresa.");

                    ret.TipoAmbiente = empConfig.TipoAmbienteSIGEN;

                    if (codEmpresas > 0)
                    {
                        if (empConfig.TipoAmbienteSIGEN == 0)
                            throw new Exception("Tipo de ambiente integração SIGEN+, não configurado no cadastro da empresa [" + empConfig.Descricao + "].");

                        // Both company credentials are required. IsNullOrEmpty rejects null or
                        // empty, but a whitespace-only value passes.
                        if (string.IsNullOrEmpty(empConfig.UsuarioResponsavelLegalSIGEN))
                            throw new Exception("Usuário Responsável Legal, não configurado no cadastro da empresa guia " + "Parâmetros" + " na seção " + "Integração SIGEN+ " + " [" + empConfig.Descricao + "].");
                        if (string.IsNullOrEmpty(empConfig.SenhaResponsavelLegalSIGEN))
                            throw new Exception("Senha do Responável Legal, não configurada no cadastro da empresa guia " + "Parâmetros" + " na seção " + "Integração SIGEN+ " + " [" + empConfig.Descricao + "].");

                        // The token is the Base64 of the ASCII bytes of user, colon, password. For
                        // example, user "a" and password "b" give "a:b", which encodes to "YTpi".
                        // It is only set when a positive company code was given.
                        ret.TokenResponvelLegal = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes($"{empConfig.UsuarioResponsavelLegalSIGEN}:{empConfig.SenhaResponsavelLegalSIGEN}"));
                    }

                    // Technician credentials load whenever a technician code is given, regardless
                    // of the company branch above, and are read from agrotoxico_TAB_ART by Cod.
                    if (codTecnico != null)
                    {
                        //Carrega Tecnico
                        var tecnico = db.agrotoxico_TAB_ART.Where(tec => tec.Cod == codTecnico).Select(tec => new
                        {
                            tec.UsuarioIntegracoesEstaduais,
                            tec.SenhaIntegracoesEstaduais
                        }).FirstOrDefault();

                        if (string.IsNullOrEmpty(tecnico.UsuarioIntegracoesEstaduais))
                            throw new Exception("Usuário integração SIGEN+, não configurado no cadastro do responável técnico.");
                        if (string.IsNullOrEmpty(tecnico.SenhaIntegracoesEstaduais))
                            throw new Exception("Senha integração SIGEN+, não configurado no cadastro do responável técnico.");

                        // Same user:password Base64 format as the company token, stored separately
                        // in TokenTecnico.
                        ret.TokenTecnico = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes($"{tecnico.UsuarioIntegracoesEstaduais}:{tecnico.SenhaIntegracoesEstaduais}"));
                    }

                    break;
                case TipoIntegracao.SIDAGO:

                    ret.TipoIntegracao = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoIntegracao.SIDAGO;

                    //carrega configuracao empresa.
                    var sidagoEmp = db.TAB_Empresas.Where(emp => codEmpresas == null ? emp.TipoAmbienteSIDAGO > 0 : emp.Cod == codEmpresas).Select(emp => new {
                        emp.Cod,
                        emp.Descricao,
                        emp.TipoAmbienteSIDAGO,
                        emp.ChaveSIDAGO
                    }).FirstOrDefault();

                    if (sidagoEmp == null)
                        throw new Exception("Tipo de ambiente integração SIDAGO, não configurado no cadastro da empresa.");

                    ret.TipoAmbiente = sidagoEmp.TipoAmbienteSIDAGO;
                    // The SIDAGO key is passed through unencoded in TokenResponvelLegal, and it is
                    // set even when no company code is given.
                    ret.TokenResponvelLegal = sidagoEmp.ChaveSIDAGO;

                    if (codEmpresas > 0)
                    {
                        // Only the environment type is validated for SIDAGO; the key itself has no
                        // check.
                        if (sidagoEmp.TipoAmbienteSIDAGO == 0)
                            throw new Exception("Tipo de ambiente integração SIDAGO, não configurado no cadastro da empresa [" + sidagoEmp.Descricao + "].");
                    }

                    break;
            }

            return ret;
        }
    }
}
