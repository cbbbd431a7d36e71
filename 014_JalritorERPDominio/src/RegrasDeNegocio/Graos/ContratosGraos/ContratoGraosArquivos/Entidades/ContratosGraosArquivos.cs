/*
 * Input for saving files to one grain contract: the contract entity if the caller already has it,
 * its code, and the uploaded files.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos.Entidades
{
    public class ContratosGraosArquivos
    {
        public TAB_ContratosGraos TAB_ContratosGraos { get; set; }
        public int CodContratosGraos { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
    }
}
