using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    /// <summary>
    /// A city as the apps read it, with its state and IBGE code (0 when the city has none).
    /// </summary>
    public class Cidade
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string UF { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
        public int CodCidadeIBGE { get; set; }
    }
}
