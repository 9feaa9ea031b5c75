/*
 * Pairs a UCI string with a Service, which in turn carries a port and a Configuration.
 */
namespace Belrevex.HR.Core.Models.Configuration
{
    public class Mobileconnectivity
    {
        private string uCI;
        public string UCI { get => uCI; set => uCI = value; }

        private Service service;
        public Service Service { get => service; set => service = value; }
    }
}
