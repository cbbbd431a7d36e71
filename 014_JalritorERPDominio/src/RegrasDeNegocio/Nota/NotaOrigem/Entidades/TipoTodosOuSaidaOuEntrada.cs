using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaOrigem.Entidades
{
    /// <summary>
    /// Values of FiltrosConsultaNotaOrigem.Tipo: every note, exit notes only or entry notes only.
    /// </summary>
    public enum TipoTodosOuSaidaOuEntrada
    {
        [Description("Todos")]
        Todos = 0,
        [Description("Saída")]
        Saida = 1,
        [Description("Entrada")]
        Entrada = 2
    }
}
