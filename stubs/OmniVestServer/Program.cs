// Stand-in portfolio server's start: listens at the App.config addresses until Enter is pressed.
using System;
using System.Configuration;

namespace OmniVestServer
{
    static class Program
    {
        static void Main()
        {
            var settings = ConfigurationManager.AppSettings;
            using (var service = new OmniVestService(TimeSpan.FromSeconds(int.Parse(settings["HeartBeatSeconds"]))))
            {
                var host = OmniVestService.Start(service, new Uri(settings["OmniVestServerAddress"]), new Uri(settings["OmniVestPublisherServerAddress"]));
                Console.WriteLine("OmniVest stand-in server at " + settings["OmniVestServerAddress"] + "; Enter stops it.");
                Console.ReadLine();
                host.Abort();
            }
        }
    }
}
