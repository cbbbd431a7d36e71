using System;
using System.Web.UI.WebControls;

namespace Jalritor.Util.UI.Mensagens
{
    /// <summary>
    /// Classe para guardar as informações dos alertas de campos obrigatórios na página
    /// </summary>
    public class AttributeValidation
    {
        public string Name { get; set; }
        public int Painel { get; set; }
        public TypeNotificator? Type { get; private set; }

        /// <summary>
        /// Construtor
        /// </summary>
        public AttributeValidation(String Name = "", TypeNotificator? Type = null, int Painel = 0)
        {
            if (!string.IsNullOrEmpty(Name))
                this.Name = Name;

            if (Type != null)
                this.Type = Type;
            else
                this.Type = TypeNotificator.Error;

            this.Painel = Painel;
        }
        /// <summary>
        /// Convenção para cor
        /// <para>Erro</para>
        /// </summary>
        public AttributeValidation asError()
        {
            this.Type = TypeNotificator.Error;
            return this;
        }
        /// <summary>
        /// Convenção para cor
        /// <para>Sucesso</para>
        /// </summary>
        public AttributeValidation asSuccess()
        {
            this.Type = TypeNotificator.Success;
            return this;
        }
        /// <summary>
        /// Convenção para cor
        /// <para>Aviso</para>
        /// </summary>
        public AttributeValidation asWarning()
        {
            this.Type = TypeNotificator.Warning;
            return this;
        }
        /// <summary>
        /// Convenção para cor
        /// <para>Informação</para>
        /// </summary>
        public AttributeValidation asInfo()
        {
            this.Type = TypeNotificator.Info;
            return this;
        }

    }

}
