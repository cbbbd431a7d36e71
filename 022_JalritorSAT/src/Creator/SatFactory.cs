/*
 * Declares the creator contract, in which each subclass decides which concrete Sat PegarSat
 * returns.
 */
using Jalritor.SAT.Product;

namespace Jalritor.SAT.Creator
{
    public abstract class SatFactory
    {
        public abstract Sat PegarSat();
    }
}
