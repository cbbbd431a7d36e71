/*
 * Gives the shape of an error reply whose JSON holds an "error" object. ErrorMessage carries that
 * object's message, type, user-facing title and text, code and subcode, with property names
 * matching the JSON keys verbatim.
 */
namespace Jalritor.Integracoes.Mensagens.Whatsapp.Model
{
    public class Error
    {
        #region[Propriedades]
        public ErrorMessage error { get; set; }
        #endregion[Propriedades]
    }

    public class ErrorMessage
    {
        #region[Propriedades]
        public string message { get; set; }
        public string type { get; set; }
        public string error_user_msg { get; set; }
        public string error_user_title { get; set; }
        public int code { get; set; }
        public int error_subcode { get; set; }
        #endregion[Propriedades]
    }
}
