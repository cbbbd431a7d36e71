/*
 * Maps the platform's numeric error codes and sub-codes to Portuguese titles and descriptions held
 * in attributes on each member. TrataErro passes error.code and error.error_subcode to
 * WhatsappErroHelper.RetornaDescricaoErro and, when the text it gets back is blank, shows the
 * answer's error_user_msg or else its message. The lookup goes by number, so each member's value
 * must stay equal to the code the platform sends, while names can change without effect. No two
 * members of either enum share a value, so a code leads to one title and one description.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Error
{
    /// <summary>
    /// The platform's error codes (error.code of its answer), each with the title and description
    /// WhatsappErroHelper shows. A code not listed here gives no title and no description.
    /// </summary>
    public enum CodigosErros
    {
        /// <summary>
        /// Zero is a real code here, unlike in SubCodigosErros, where zero stands for an answer
        /// with no sub-code.
        /// </summary>
        [TituloErro("Falha de autenticação")]
        [Description("Não foi possível autenticar a conta. Verifique o token de acesso.")]
        AuthException = 0,

        [TituloErro("Método da API")]
        [Description("O aplicativo não tem permissão ou capacidade para usar este recurso.")]
        MetodoAPI = 3,

        [TituloErro("Muitas chamadas")]
        [Description("O limite de chamadas do aplicativo foi atingido. Tente novamente mais tarde.")]
        MuitasChamadas = 4,

        [TituloErro("Permissão negada")]
        [Description("A permissão para esta operação não foi concedida ou foi removida.")]
        PermissaoNegada = 10,

        [TituloErro("Parâmetro inválido")]
        [Description("Um parâmetro enviado não é aceito ou está escrito de forma errada.")]
        ParametroInvalido = 100,

        /// <summary>
        /// Kept apart from AuthException: the platform reports an expired or invalid token with its
        /// own code, so the two reach the user with different advice.
        /// </summary>
        [TituloErro("Token de acesso expirado")]
        [Description("O token de acesso expirou ou é inválido. Gere um novo token.")]
        TokenExpirado = 190,

        [TituloErro("Conta bloqueada temporariamente")]
        [Description("A conta foi bloqueada temporariamente por violação de política.")]
        ContaBloqueadaTemporariamente = 368,

        /// <summary>
        /// The values are not contiguous and go past six digits. Casting an int to this enum
        /// succeeds even when no member has that value, say 131001; such a value carries no
        /// attributes, and TrataErro's fallback to the platform's text covers the blank description
        /// that follows.
        /// </summary>
        [TituloErro("Limite de taxa atingido")]
        [Description("O número de mensagens enviadas excedeu o limite do número de telefone.")]
        LimiteTaxa = 130429,

        /// <summary>
        /// 131000 is the platform's generic failure; its text asks for a retry because the answer
        /// says nothing more specific.
        /// </summary>
        [TituloErro("Erro desconhecido")]
        [Description("Ocorreu um erro desconhecido na plataforma. Tente novamente.")]
        ErroDesconhecido = 131000,

        [TituloErro("Acesso negado")]
        [Description("A permissão para enviar mensagens por este número foi negada.")]
        AcessoNegado = 131005,

        [TituloErro("Parâmetro obrigatório ausente")]
        [Description("Um parâmetro obrigatório não foi informado.")]
        ParametroObrigatorioAusente = 131008,

        [TituloErro("Valor de parâmetro inválido")]
        [Description("O valor de um parâmetro não é válido.")]
        ValorParametroInvalido = 131009,

        [TituloErro("Serviço indisponível")]
        [Description("O serviço está temporariamente indisponível.")]
        ServicoIndisponivel = 131016,

        [TituloErro("Destinatário igual ao remetente")]
        [Description("O número de destino é o mesmo número que envia a mensagem.")]
        DestinatarioIgualRemetente = 131021,

        [TituloErro("Mensagem não entregue")]
        [Description("A mensagem não pôde ser entregue ao destinatário.")]
        MensagemNaoEntregue = 131026,

        [TituloErro("Conta bloqueada")]
        [Description("A conta foi bloqueada e não pode enviar mensagens.")]
        ContaBloqueada = 131031,

        [TituloErro("Mensagem de reengajamento")]
        [Description("Mais de 24 horas se passaram desde a última resposta do destinatário; envie um template.")]
        MensagemReengajamento = 131047,

        [TituloErro("Tipo de mensagem não suportado")]
        [Description("O tipo de mensagem enviado não é suportado.")]
        TipoMensagemNaoSuportado = 131051,

        [TituloErro("Erro ao baixar mídia")]
        [Description("A mídia enviada pelo destinatário não pôde ser baixada.")]
        ErroDownloadMidia = 131052,

        [TituloErro("Erro ao enviar mídia")]
        [Description("A mídia da mensagem não pôde ser enviada.")]
        ErroUploadMidia = 131053,

        [TituloErro("Limite de mensagens para o mesmo destinatário")]
        [Description("Muitas mensagens foram enviadas ao mesmo número em pouco tempo.")]
        LimiteParDestinatario = 131056,

        /// <summary>
        /// From 132000 on, the codes concern filling a template: parameter count, existence in the
        /// language, length, characters and format of each parameter.
        /// </summary>
        [TituloErro("Quantidade de parâmetros do template")]
        [Description("A quantidade de parâmetros enviados difere da quantidade do template.")]
        QuantidadeParametrosTemplate = 132000,

        [TituloErro("Template inexistente")]
        [Description("O template não existe no idioma informado ou não foi aprovado.")]
        TemplateInexistente = 132001,

        [TituloErro("Texto do template muito longo")]
        [Description("O texto do template preenchido excede o tamanho permitido.")]
        TextoTemplateMuitoLongo = 132005,

        [TituloErro("Política de caracteres do template")]
        [Description("O conteúdo dos parâmetros viola a política de formato do template.")]
        PoliticaCaracteresTemplate = 132007,

        [TituloErro("Formato de parâmetro do template")]
        [Description("O formato de um parâmetro não corresponde ao definido no template.")]
        FormatoParametroTemplate = 132012,

        /// <summary>
        /// The last member; a new code is added as another member with both attributes, or it
        /// reaches the user only through the platform's own text.
        /// </summary>
        [TituloErro("Número não registrado")]
        [Description("O número de telefone não está registrado na plataforma.")]
        NumeroNaoRegistrado = 133010
    }

    /// <summary>
    /// The platform's sub-codes (error.error_subcode), read with the code. 0 is an answer with no
    /// sub-code: its title and description are empty, so it adds no text.
    /// </summary>
    public enum SubCodigosErros
    {
        [TituloErro("")]
        [Description("")]
        Nenhum = 0,

        /// <summary>
        /// Sub-codes are a separate numbering from CodigosErros, and the helper receives both
        /// values together. These two describe failures when a template is created, the operation
        /// Whatsapp exposes as CriarTemplateMensagem and EditarTemplateMensagem.
        /// </summary>
        [TituloErro("Idioma do template em exclusão")]
        [Description("O idioma deste template está sendo excluído; aguarde para criá-lo novamente.")]
        IdiomaTemplateEmExclusao = 2388023,

        [TituloErro("Template já existe")]
        [Description("Já existe um template com este nome e idioma.")]
        TemplateJaExiste = 2388024
    }
}
