/*
 * Routes each pesticide-system call to a SIGEN, SISDEV or SIDAGO worker, picked by TipoIntegracao
 * in the shared configuration. Every public method builds a fresh per-system configuration and a
 * fresh worker, so nothing is cached between calls and the calls can come in any order. Each
 * per-system configuration copies only TipoAmbiente plus, where the system takes one, a
 * credential: SIGEN's Token or SIDAGO's Chave. Lookups and notes use TokenResponvelLegal. When an
 * integration has no branch for an operation, the call falls to NaoDisponivel and no worker is
 * built.
 */
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIDAGO.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos
{
    /// <summary>
    /// Entry point of the state pesticide systems: each call goes to the system of the configured
    /// integration (SIGEN+ in SC, SISDEV in MT, SIDAGO in GO). Prescriptions are sent with the
    /// technician's token and everything else with the legal responsible's. A call the configured
    /// system does not offer is refused with a business error.
    /// </summary>
    public class Agrotoxicos
    {
        /// <summary>
        /// Read on every call, for the integration type, the environment and both tokens; the class
        /// keeps no other state.
        /// </summary>
        private readonly Configuracoes _configuracoes;

        public Agrotoxicos(Configuracoes configuracoes)
        {
            _configuracoes = configuracoes;
        }

        /// <summary>
        /// The caller chooses which token goes in, so this one builder serves both the legal
        /// responsible's and the technician's calls.
        /// </summary>
        private ConfiguracoesSIGEN ConfiguracoesSIGEN(string token)
        {
            return new ConfiguracoesSIGEN { TipoAmbiente = _configuracoes.TipoAmbiente, Token = token };
        }

        /// <summary>
        /// Only the environment type is copied; this class gives SISDEV no token or key.
        /// </summary>
        private ConfiguracoesSISDEV ConfiguracoesSISDEV()
        {
            return new ConfiguracoesSISDEV { TipoAmbiente = _configuracoes.TipoAmbiente };
        }

        /// <summary>
        /// The token chosen by the caller travels as Chave, which is SIDAGO's name for the
        /// credential.
        /// </summary>
        private ConfiguracoesSIDAGO ConfiguracoesSIDAGO(string chave)
        {
            return new ConfiguracoesSIDAGO { TipoAmbiente = _configuracoes.TipoAmbiente, Chave = chave };
        }

        private RegraDeNegocioException NaoDisponivel()
        {
            // The integration is named in the message by the Description of its enum member, so
            // renaming a description changes what users read.
            return new RegraDeNegocioException(string.Format("Operação não disponível na integração {0}.", Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(_configuracoes.TipoIntegracao, true)));
        }

        /// <summary>
        /// SIGEN+ looks the places up by the city's IBGE code, SISDEV by the producer's CPF/CNPJ.
        /// </summary>
        public List<Localidade> RetornaLocalidades(int codCidadeIBGE, string CPFCNPJ)
        {
            // SIDAGO, and any value without a case, falls to the default and is refused.
            switch (_configuracoes.TipoIntegracao)
            {
                case Enumerados.TipoIntegracao.SIGEN:
                    // SIGEN uses only codCidadeIBGE, so CPFCNPJ is ignored here.
                    return new SIGEN.Localidades.IntegrarLocalidades(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal)).RetornaLocalidades(codCidadeIBGE);
                case Enumerados.TipoIntegracao.SISDEV:
                    // SISDEV uses only CPFCNPJ, so codCidadeIBGE is ignored here.
                    return new SISDEV.Localidades.IntegrarLocalidades(ConfiguracoesSISDEV()).RetornaLocalidades(CPFCNPJ);
                default:
                    throw NaoDisponivel();
            }
        }

        /// <summary>
        /// SIGEN and SISDEV are the only integrations served; SIDAGO is refused.
        /// </summary>
        public List<Cultura> RetornaCulturas()
        {
            switch (_configuracoes.TipoIntegracao)
            {
                case Enumerados.TipoIntegracao.SIGEN:
                    return new SIGEN.Culturas.IntegrarCulturas(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal)).RetornaCulturas();
                case Enumerados.TipoIntegracao.SISDEV:
                    return new SISDEV.Culturas.IntegrarCulturas(ConfiguracoesSISDEV()).RetornaCulturas();
                default:
                    throw NaoDisponivel();
            }
        }

        /// <summary>
        /// As with cultures, only SIGEN and SISDEV have a case here.
        /// </summary>
        public List<Diagnostico> RetornaDiagnosticos()
        {
            switch (_configuracoes.TipoIntegracao)
            {
                case Enumerados.TipoIntegracao.SIGEN:
                    return new SIGEN.Diagnosticos.IntegrarDiagnosticos(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal)).RetornaDiagnosticos();
                case Enumerados.TipoIntegracao.SISDEV:
                    return new SISDEV.Diagnosticos.IntegrarDiagnosticos(ConfiguracoesSISDEV()).RetornaDiagnosticos();
                default:
                    throw NaoDisponivel();
            }
        }

        /// <summary>
        /// SISDEV filters the products by their MAPA registration number; SIGEN+ lists them all.
        /// </summary>
        public List<Produto> RetornaProdutos(string numeroRegistroMAPA)
        {
            switch (_configuracoes.TipoIntegracao)
            {
                case Enumerados.TipoIntegracao.SIGEN:
                    // numeroRegistroMAPA is not passed to SIGEN, so any value, null included,
                    // gives the same full list.
                    return new SIGEN.Produtos.IntegrarProduto(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal)).RetornaProdutos();
                case Enumerados.TipoIntegracao.SISDEV:
                    return new SISDEV.Produtos.IntegrarProduto(ConfiguracoesSISDEV()).RetornaProdutos(numeroRegistroMAPA);
                default:
                    throw NaoDisponivel();
            }
        }

        /// <summary>
        /// Only SISDEV keeps a list of application types (its prescriptions send one per diagnosis).
        /// </summary>
        public List<TipoAplicacao> RetornaTiposAplicacoes()
        {
            // The check runs before any configuration or worker is built, so an unsupported
            // integration makes no request.
            if (_configuracoes.TipoIntegracao != Enumerados.TipoIntegracao.SISDEV)
                throw NaoDisponivel();

            return new SISDEV.TiposAplicacoes.IntegrarTiposAplicacoes(ConfiguracoesSISDEV()).RetornaTiposAplicacoes();
        }

        public List<CategoriaSementes> RetornaCategoriaSementes()
        {
            if (_configuracoes.TipoIntegracao != Enumerados.TipoIntegracao.SISDEV)
                throw NaoDisponivel();

            return new SISDEV.Sementes.IntegrarSementes(ConfiguracoesSISDEV()).RetornaCategoriaSementes();
        }

        public List<ProdutoSementes> RetornaProdutoSementes(int codIntegracaoEstadualEspecie)
        {
            if (_configuracoes.TipoIntegracao != Enumerados.TipoIntegracao.SISDEV)
                throw NaoDisponivel();

            return new SISDEV.Sementes.IntegrarSementes(ConfiguracoesSISDEV()).RetornaProdutoSementes(codIntegracaoEstadualEspecie);
        }

        /// <summary>
        /// Returns the same SIGEN list as RetornaUnidadesMedidas(Embalagem), behind the same
        /// SIGEN-only guard.
        /// </summary>
        public List<UnidadeMedida> RetornaVolumesEmbalagens()
        {
            if (_configuracoes.TipoIntegracao != Enumerados.TipoIntegracao.SIGEN)
                throw NaoDisponivel();

            return new SIGEN.UnidadesMedidas.IntegrarUnidadesMedidas(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal)).RetornaVolumesEmbalagens();
        }

        /// <summary>
        /// The packaging units are the packaging volumes; area and dosage have lists of their own.
        /// </summary>
        public List<UnidadeMedida> RetornaUnidadesMedidas(Enumerados.TipoUnidadesMedidas tipo)
        {
            if (_configuracoes.TipoIntegracao != Enumerados.TipoIntegracao.SIGEN)
                throw NaoDisponivel();

            // One worker is built; the unit type only chooses which of its methods is called.
            var unidadesMedidas = new SIGEN.UnidadesMedidas.IntegrarUnidadesMedidas(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal));
            switch (tipo)
            {
                case Enumerados.TipoUnidadesMedidas.Dosagem:
                    return unidadesMedidas.RetornaUnidadesMedidasDosagem();
                case Enumerados.TipoUnidadesMedidas.Embalagem:
                    return unidadesMedidas.RetornaVolumesEmbalagens();
                default:
                    // Any value other than Dosagem and Embalagem reaches the general list.
                    return unidadesMedidas.RetornaUnidadesMedidas();
            }
        }

        /// <summary>
        /// movimentarSementes only matters to SISDEV, which also moves the seed stock of the notes.
        /// </summary>
        public List<NotaRetorno> EnviarNota(List<Nota> notas, bool movimentarSementes)
        {
            switch (_configuracoes.TipoIntegracao)
            {
                case Enumerados.TipoIntegracao.SIGEN:
                    // SIGEN and SIDAGO ignore movimentarSementes; only the SISDEV call receives
                    // it.
                    return new SIGEN.Notas.IntegrarNotas(ConfiguracoesSIGEN(_configuracoes.TokenResponvelLegal)).EnviarNotas(notas);
                case Enumerados.TipoIntegracao.SISDEV:
                    return new SISDEV.Notas.IntegrarNotas(ConfiguracoesSISDEV()).EnviarNotas(notas, movimentarSementes);
                case Enumerados.TipoIntegracao.SIDAGO:
                    // SIDAGO notes carry the legal responsible's token as Chave, the same token
                    // SIGEN notes use.
                    return new SIDAGO.Notas.IntegrarNotas(ConfiguracoesSIDAGO(_configuracoes.TokenResponvelLegal)).EnviarNotas(notas);
                default:
                    throw NaoDisponivel();
            }
        }

        public List<ReceitaRetorno> EnviarReceita(List<Receita> receitas)
        {
            switch (_configuracoes.TipoIntegracao)
            {
                case Enumerados.TipoIntegracao.SIGEN:
                    // Prescriptions are the only calls that take TokenTecnico, for SIGEN here and
                    // for SIDAGO below.
                    return new SIGEN.Receitas.IntegrarReceitas(ConfiguracoesSIGEN(_configuracoes.TokenTecnico)).EnviarReceitas(receitas);
                case Enumerados.TipoIntegracao.SISDEV:
                    // SISDEV gets no token for prescriptions either, so the choice of token
                    // touches only SIGEN and SIDAGO.
                    return new SISDEV.Receitas.IntegrarReceitas(ConfiguracoesSISDEV()).EnviarReceitas(receitas);
                case Enumerados.TipoIntegracao.SIDAGO:
                    return new SIDAGO.Receitas.IntegrarReceitas(ConfiguracoesSIDAGO(_configuracoes.TokenTecnico)).EnviarReceitas(receitas);
                default:
                    throw NaoDisponivel();
            }
        }
    }
}
