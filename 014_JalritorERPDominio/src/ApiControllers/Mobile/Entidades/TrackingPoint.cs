/*
 * Holds one geographic position as latitude and longitude doubles, with its timestamp.
 */
using System;
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class TrackingPoint
    {
        public double Latitude { get; set; }

        public double Longitude { get; set; }

        public DateTime Data { get; set; }
    }
}
