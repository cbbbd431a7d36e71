/*
 * Holds the data for closing a period: the responsible person's name, CPF, phone and e-mail, one
 * text flag for each event group in the Fechamento_ properties, and Fechamento_compSemMovto.
 */
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class FechamentoPeriodo
    {
        public Retornos retEventos;
        public string ID { get; set; }
        public string Responsavel_nmResp { get; set; }
        public string Responsavel_cpfResp { get; set; }
        public string Responsavel_telefone { get; set; }
        public string Responsavel_email { get; set; }
        /// <summary>
        /// Each flag is a string, so its allowed values come from the code that fills it.
        /// </summary>
        public string Fechamento_evtServTm { get; set; }
        public string Fechamento_evtServPr { get; set; }
        public string Fechamento_evtAssDespRec { get; set; }
        public string Fechamento_evtAssDespRep { get; set; }
        public string Fechamento_evtAquis { get; set; }
        public string Fechamento_evtComProd { get; set; }
        public string Fechamento_evtCPRB { get; set; }
        public string Fechamento_evtPgtos { get; set; }
        public string Fechamento_compSemMovto { get; set; }
    }
}
