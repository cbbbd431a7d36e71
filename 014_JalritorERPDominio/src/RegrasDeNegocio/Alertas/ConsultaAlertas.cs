/*
 * Turns alert query rows into view models, using the given database context or a new one when null
 * is passed.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Alerta.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Alertas
{
    public class ConsultaAlertas
    {
        private DataBaseEntities _db;
        public ConsultaAlertas(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Members are read through runtime dynamic binding, and each collection is joined with
        /// "&lt;br&gt;", so ["A","B"] becomes "A&lt;br&gt;B".
        /// </summary>
        private List<MV_Alertas> QuebraLinha(List<dynamic> lista)
        {
            var AlertasMV = lista.Select(g => new MV_Alertas
            {
                CodAlertas = g.CodAlertas,
                CodAlertasTipos = g.CodAlertasTipos,
                Tipo = g.Tipo,
                Criterios = String.Join("<br>", g.Criterios),
                Destinatarios = String.Join("<br>", g.Destinatarios),
                Valor = String.Join("<br>", g.Valor),
            }).ToList();

            return AlertasMV;
        }
    }
}
