using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// A container whose components reach its services through their Site: the container offers
    /// an IServiceContainer, so a component can add services (such as an ISelectionService) for
    /// the others.
    /// </summary>
    public class ServicableContainer : Container
    {
        private readonly ServiceContainer _services = new ServiceContainer();

        protected override object GetService(Type service)
        {
            if (service == typeof(IServiceContainer))
                return _services;
            return _services.GetService(service) ?? base.GetService(service);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                _services.Dispose();
            base.Dispose(disposing);
        }
    }
}
