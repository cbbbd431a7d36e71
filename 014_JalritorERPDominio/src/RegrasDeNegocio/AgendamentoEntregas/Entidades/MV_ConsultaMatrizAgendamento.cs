/*
 * Holds one flat row for a delivery-scheduling grid: a product line, identified by product,
 * pre-sale item and scheduling type codes, with its total quantity and up to twenty scheduling
 * slots laid out side by side. Each slot is four properties sharing a numeric suffix: an item
 * code, a date, a shift and a scheduled quantity. The class has no logic, so whatever fills or
 * reads it must handle the slots one by one, by name.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AgendamentoEntregas.Entidades
{
    /// <summary>
    /// Every member is a public auto-property with no validation, so unset value-type properties
    /// keep their defaults, such as 0 for the int and decimal properties.
    /// </summary>
    public class MV_ConsultaMatrizAgendamento
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodPreVendaItens { get; set; }
        public int CodAgendamentoEntregaTipos { get; set; }
        /// <summary>
        /// Nothing in this class checks that the twenty QuantidadeAgendada values add up to this
        /// quantity or stay within it.
        /// </summary>
        public decimal Quantidade { get; set; }

        /// <summary>
        /// Unlike the slot codes, this code is a plain int, so an unset origin reads as 0 and not
        /// as null.
        /// </summary>
        public int CodAgendamentoEntregaItensOrigem { get; set; }
        /// <summary>
        /// Slot 1 begins here, and properties with the same suffix number belong together. A null
        /// item code or date is how an unused slot shows, because the quantity cannot be null.
        /// </summary>
        public int? CodAgendamentoEntregaItens1 { get; set; }
        public DateTime? DataAgendamento1 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento1 { get; set; }
        /// <summary>
        /// This value cannot be null, so an empty slot reads as 0 here. A slot with 0 scheduled
        /// therefore looks the same as an unused one unless the code or date is also checked.
        /// </summary>
        public decimal QuantidadeAgendada1 { get; set; }

        public int? CodAgendamentoEntregaItens2 { get; set; }
        public DateTime? DataAgendamento2 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento2 { get; set; }
        public decimal QuantidadeAgendada2 { get; set; }

        public int? CodAgendamentoEntregaItens3 { get; set; }
        public DateTime? DataAgendamento3 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento3 { get; set; }
        public decimal QuantidadeAgendada3 { get; set; }

        public int? CodAgendamentoEntregaItens4 { get; set; }
        public DateTime? DataAgendamento4 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento4 { get; set; }
        public decimal QuantidadeAgendada4 { get; set; }

        public int? CodAgendamentoEntregaItens5 { get; set; }
        public DateTime? DataAgendamento5 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento5 { get; set; }
        public decimal QuantidadeAgendada5 { get; set; }

        public int? CodAgendamentoEntregaItens6 { get; set; }
        public DateTime? DataAgendamento6 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento6 { get; set; }
        public decimal QuantidadeAgendada6 { get; set; }

        public int? CodAgendamentoEntregaItens7 { get; set; }
        public DateTime? DataAgendamento7 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento7 { get; set; }
        public decimal QuantidadeAgendada7 { get; set; }

        public int? CodAgendamentoEntregaItens8 { get; set; }
        public DateTime? DataAgendamento8 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento8 { get; set; }
        public decimal QuantidadeAgendada8 { get; set; }

        public int? CodAgendamentoEntregaItens9 { get; set; }
        public DateTime? DataAgendamento9 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento9 { get; set; }
        public decimal QuantidadeAgendada9 { get; set; }

        public int? CodAgendamentoEntregaItens10 { get; set; }
        public DateTime? DataAgendamento10 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento10 { get; set; }
        public decimal QuantidadeAgendada10 { get; set; }

        public int? CodAgendamentoEntregaItens11 { get; set; }
        public DateTime? DataAgendamento11 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento11 { get; set; }
        public decimal QuantidadeAgendada11 { get; set; }

        public int? CodAgendamentoEntregaItens12 { get; set; }
        public DateTime? DataAgendamento12 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento12 { get; set; }
        public decimal QuantidadeAgendada12 { get; set; }

        public int? CodAgendamentoEntregaItens13 { get; set; }
        public DateTime? DataAgendamento13 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento13 { get; set; }
        public decimal QuantidadeAgendada13 { get; set; }

        public int? CodAgendamentoEntregaItens14 { get; set; }
        public DateTime? DataAgendamento14 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento14 { get; set; }
        public decimal QuantidadeAgendada14 { get; set; }

        public int? CodAgendamentoEntregaItens15 { get; set; }
        public DateTime? DataAgendamento15 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento15 { get; set; }
        public decimal QuantidadeAgendada15 { get; set; }

        public int? CodAgendamentoEntregaItens16 { get; set; }
        public DateTime? DataAgendamento16 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento16 { get; set; }
        public decimal QuantidadeAgendada16 { get; set; }

        public int? CodAgendamentoEntregaItens17 { get; set; }
        public DateTime? DataAgendamento17 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento17 { get; set; }
        public decimal QuantidadeAgendada17 { get; set; }

        public int? CodAgendamentoEntregaItens18 { get; set; }
        public DateTime? DataAgendamento18 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento18 { get; set; }
        public decimal QuantidadeAgendada18 { get; set; }

        public int? CodAgendamentoEntregaItens19 { get; set; }
        public DateTime? DataAgendamento19 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento19 { get; set; }
        public decimal QuantidadeAgendada19 { get; set; }

        /// <summary>
        /// Slot 20 is the last. A 21st slot would need four new properties, and every place that
        /// fills or reads the slots by name would need the same change, since there is no
        /// collection or indexer.
        /// </summary>
        public int? CodAgendamentoEntregaItens20 { get; set; }
        public DateTime? DataAgendamento20 { get; set; }
        public AgendamentoEntregasTurno TurnoAgendamento20 { get; set; }
        public decimal QuantidadeAgendada20 { get; set; }
    }
}
