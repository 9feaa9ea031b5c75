/*
 * Holds a port number and a nested Configuration. The port is a plain int with no range check.
 */
namespace Belrevex.HR.Core.Models.Configuration
{
    public class Service
    {
        private int port;
        public int Port { get => port; set => port = value; }

        private Configuration configuration;
        public Configuration Configuration { get => configuration; set => configuration = value; }
    }
}
