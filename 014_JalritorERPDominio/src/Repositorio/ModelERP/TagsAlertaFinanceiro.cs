/*
 * Lists the placeholders a financial alert message can contain. Each member after Tags pairs a
 * display label with a bracketed token through TagMensagem, for example [valor] for Valor.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;

    public enum TagsAlertaFinanceiro
    {
        /// <summary>
        /// Tags (0) carries only a label and no TagMensagem token, so code that reads tokens finds
        /// none on it.
        /// </summary>
        [Description("Tags")]
        Tags = 0,
        [TagMensagem("[emp_Descricao]")]
        [Description("Descrição Empresa")]
        DescricaoEmpresa = 1,
        [TagMensagem("[cli_Descricao]")]
        [Description("Nome Cliente")]
        NomeCliente = 2,
        [TagMensagem("[dias_para_o_Vencimento]")]
        [Description("Dias Vencimento")]
        DiasVencimento = 3,
        [TagMensagem("[numero_titulo]")]
        [Description("Número do Título")]
        NumeroTitulo = 4,
        [TagMensagem("[sequencial_titulo]")]
        [Description("Sequencial do Título")]
        SequencialTitulo = 5,
        [TagMensagem("[data_vencimento]")]
        [Description("Data Vencimento")]
        DataVencimento = 6,
        [TagMensagem("[data_programacao]")]
        [Description("Data Programação")]
        DataProgramacao = 7,
        [TagMensagem("[valor]")]
        [Description("Valor")]
        Valor = 8,
        [TagMensagem("[linha_digitavel]")]
        [Description("Linha Digitável")]
        LinhaDigitavel = 9,
        /// <summary>
        /// RepetirInicio and RepetirFim are declared as a start and end pair of tokens,
        /// [repetir_inicio] and [repetir_fim]. Each of the other tokens stands for a single value.
        /// </summary>
        [TagMensagem("[repetir_inicio]")]
        [Description("Repetir Início")]
        RepetirInicio = 10,
        [TagMensagem("[repetir_fim]")]
        [Description("Repetir Fim")]
        RepetirFim = 11,
    }
}
