/*
 * Creates a new CSDevices object on every PegarSat call and returns it typed as the abstract Sat.
 */
using Jalritor.SAT.ConcreteProduct;
using Jalritor.SAT.Creator;
using Jalritor.SAT.Product;

namespace Jalritor.SAT.ConcreteCreator
{
    public class CSDevicesFactory : SatFactory
    {
        public override Product.Sat PegarSat()
        {
            return new CSDevices();
        }
    }
}
