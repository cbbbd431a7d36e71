using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio
{
    /// <summary>
    /// Base of the classes that collect broken rules in _inconformidades and report them all at
    /// once through VerificaInconformidades.
    /// </summary>
    public abstract class EntidadeRNInconformidade
    {
        protected IList<RegraInvalida> _inconformidades = new List<RegraInvalida>();

        /// <summary>
        /// Throws a RegraDeNegocioException holding every message collected so far (one per line)
        /// and the properties they point at; does nothing when the list is empty.
        /// </summary>
        protected void VerificaInconformidades()
        {
            if (_inconformidades.Count == 0)
                return;

            var mensagens = string.Join("<br/>", _inconformidades.Select(i => i.Mensagem).Where(m => !string.IsNullOrEmpty(m)));
            var atributos = _inconformidades
                .Where(i => !string.IsNullOrEmpty(i.Propriedade))
                .Select(i => new AttributeValidation(i.Propriedade, null, i.Painel))
                .ToList();

            _inconformidades.Clear();
            throw new RegraDeNegocioException(mensagens, atributos);
        }
    }
}
