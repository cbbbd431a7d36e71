/*
 * Shape of the /peso reply; RetornaPeso returns its top-level peso and not listaEixos.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.SaturnoSmart.Metodos.Peso.Entidades
{
    class Peso
    {
        public int peso { get; set; }
        public List<Eixo> listaEixos { get; set; }
    }
}
