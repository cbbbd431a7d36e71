/*
 * Carries one contract's uploaded files to be stored: the contract entity when already loaded,
 * otherwise its code, plus the list of files.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using static Jalritor.Util.UI.ArquivosHelper;
using System.Collections.Generic;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.ContratoGraosCPRArquivos.Entidades
{

    public class ContratosGraosCPRArquivos
    {
        public TAB_ContratosGraosCPR TAB_ContratosGraosCPR { get; set; }
        public int CodContratosGraosCPR { get; set; }
        public List<Arquivo> Arquivos { get; set; }
    }
}
