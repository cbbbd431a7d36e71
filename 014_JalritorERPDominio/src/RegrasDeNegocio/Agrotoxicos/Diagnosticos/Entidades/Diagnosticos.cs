/*
 * Data carrier for a diagnostic. The save path reads DiagnosticosIntegracoes to insert children,
 * while the search path fills CodigoIntegracoes for text matching.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos.Entidades
{
    public class Diagnosticos
    {
        /// <summary>
        /// The list starts empty so GravarDiagnosticos can read Count without a null check;
        /// CodigoIntegracoes gets no default and stays null unless set.
        /// </summary>
        public Diagnosticos()
        {
            this.DiagnosticosIntegracoes = new List<DiagnosticosIntegracoes>();
        }

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string NomeComum { get; set; }

        public List<DiagnosticosIntegracoes> DiagnosticosIntegracoes { get; set; }

        public List<string> CodigoIntegracoes { get; set; }
        
    } //end class
}
