/*
 * Groups a connect flag, an int log level and a URL string, reached through Service.Configuration.
 * None of these values is validated.
 */
namespace Belrevex.HR.Core.Models.Configuration
{
    public class Configuration
    {
        private bool connect;
        public bool Connect { get => connect; set => connect = value; }

        private int loglevel;
        public int Loglevel { get => loglevel; set => loglevel = value; }

        private string recruitingMobileUrl;
        public string RecruitingMobileUrl { get => recruitingMobileUrl; set => recruitingMobileUrl = value; }

       
    }
}
