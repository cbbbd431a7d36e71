/*
 * Row deserialized by IntegrarClassificacaoTributaria.Buscar. Cod is a long, and both vigência
 * dates are nullable, so either bound may be absent.
 */
using System;

namespace Jalritor.Util.AppPortal.Tributacao.Entidades
{
    public class MV_ClassificacaoTributaria
    {
        public long Cod { get; set; }

        public string CST { get; set; }

        public string CSTDescricao { get; set; }

        public string ClassificacaoTributacao { get; set; }

        public string ClassificacaoTributariaDescricao { get; set; }

        public decimal PercentualReducao { get; set; }

        public DateTime? DataInicioVigencia { get; set; }

        public DateTime? DataFimVigencia { get; set; }
    }
}
