using System.Collections.Generic;
namespace Jalritor.Integracoes.PlugSign.Documentos.Entidades
{
    /// <summary>
    /// History of a document as a list of activities.
    /// </summary>
    public class DocumentoHistorico
    {

        public List<Atividades> Atividade { get; set; }

    }

    public class Atividades
    {
        /// <summary>
        /// Descrição da Atividade
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Data e Hora
        /// </summary>
        public string DataHora { get; set; }
    }


}
