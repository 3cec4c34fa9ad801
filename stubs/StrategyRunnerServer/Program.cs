// Stand-in strategy-runner server's start: listens at the App.config address until Enter is pressed.
using System;
using System.Configuration;

namespace StrategyRunnerServer
{
    static class Program
    {
        static void Main()
        {
            var settings = ConfigurationManager.AppSettings;
            using (var service = new StrategyRunnerService(TimeSpan.FromSeconds(int.Parse(settings["HeartBeatSeconds"]))))
            {
                var host = StrategyRunnerService.Start(service, new Uri(settings["StrategyRunnerServerAddress"]));
                Console.WriteLine("Strategy-runner stand-in server at " + settings["StrategyRunnerServerAddress"] + "; Enter stops it.");
                Console.ReadLine();
                host.Abort();
            }
        }
    }
}
