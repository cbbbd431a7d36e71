namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum Tipo
    {
        [Description("Pavimento")]
        Pavimento = 0,
        [Description("Fase")]
        Fase = 1,
        [Description("SubFase")]
        SubFase = 2,
        [Description("Todos")]
        Todos = 3
    }
}
