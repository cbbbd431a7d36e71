/*
 * Sprint data passed in for integration; an IdAzureDevops of zero means the sprint does not exist
 * in Azure DevOps yet.
 */
using System;

namespace Jalritor.Integracoes.AzureDevops.Sprint.Entidades
{
    public class Sprint
    {
        public string Descricao { get; set; }
        public DateTime DataInicio { get; set; }
        public DateTime DataFim { get; set; }
        public int IdAzureDevops { get; set; }
    }
}
