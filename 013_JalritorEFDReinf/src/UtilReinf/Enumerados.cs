using System.ComponentModel;

namespace Jalritor.EFDReinf.UtilReinf
{
    /// <summary>tpAmb of the events, which chooses the service hosts: 1 produção, 2 produção restrita.</summary>
    public enum Tipo_Ambiente
    {
        Producao = 1,
        Producao_Restrita = 2
    }

    /// <summary>indRetif of the periodic events: 1 original, 2 retificação.</summary>
    public enum IndicadorRetificacao
    {
        Inclusao = 1,
        Retificacao = 2
    }

    /// <summary>File name suffixes of the saved XML (lot id + description + ".xml").</summary>
    public enum Tipo_Prefixo_Arquivo_Reinf
    {
        [Description("-R1000-env")] ev1000_env,
        [Description("-R1000-ret")] ev1000_env_ret,
        [Description("-R2010-env")] ev2010_env,
        [Description("-R2010-ret")] ev2010_env_ret,
        [Description("-R2020-env")] ev2020_env,
        [Description("-R2020-ret")] ev2020_env_ret,
        [Description("-R2050-env")] ev2050_env,
        [Description("-R2050-ret")] ev2050_env_ret,
        [Description("-R2055-env")] ev2055_env,
        [Description("-R2055-ret")] ev2055_env_ret,
        [Description("-R2098-env")] ev2098_env,
        [Description("-R2098-ret")] ev2098_env_ret,
        [Description("-R2099-env")] ev2099_env,
        [Description("-R2099-ret")] ev2099_env_ret,
        [Description("-R4010-env")] ev4010_env,
        [Description("-R4010-ret")] ev4010_env_ret,
        [Description("-R4020-env")] ev4020_env,
        [Description("-R4020-ret")] ev4020_env_ret,
        [Description("-R4099-env")] ev4099_env,
        [Description("-R4099-ret")] ev4099_env_ret,
        [Description("-R9000-env")] ev9000_env,
        [Description("-R9000-ret")] ev9000_env_ret
    }

    /// <summary>What the R-1000 screen asks for the taxpayer: register, remove (classification
    /// 00) or send and consult the batch.</summary>
    public enum TipoInformacaoContribuinte
    {
        CadastrarContribuinte = 1,
        RemoverContribuinte = 2,
        ConsultarContribuinte = 3
    }

    /// <summary>The periodic events by their number, as the Evento column of the stored batches
    /// holds it.</summary>
    public enum Eventos
    {
        ServicosTomados = 2010,
        ServicosPrestados = 2020,
        ComercializacaoPJ = 2050,
        AquisicaoProdutorRural = 2055,
        BeneficiarioPessoaFisica = 4010,
        BeneficiarioPessoaJuridica = 4020
    }
}
