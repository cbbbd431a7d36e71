/*
 * Request body for creating or updating an iteration node: its numeric id and name, with start and
 * finish dates nested under attributes.
 */
using System;

namespace Jalritor.Integracoes.AzureDevops.Sprint.Model
{
    class Iteration
    {
        internal class Attributes
        {
            public DateTime startDate { get; set; }
            public DateTime finishDate { get; set; }
        }
        public int id { get; set; }
        public string name { get; set; }
        public Attributes attributes { get; set; }
    }
}
