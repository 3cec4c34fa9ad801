// Stand-in web service's start: listens at the App.config address until Enter is pressed.
using System;
using System.Configuration;

namespace OTWebServiceServer
{
    static class Program
    {
        static void Main()
        {
            var address = ConfigurationManager.AppSettings["OTWebServiceAddress"];
            var host = OTWebService.Start(new OTWebService(), new Uri(address));
            Console.WriteLine("OTWebService stand-in at " + address + "; Enter stops it.");
            Console.ReadLine();
            host.Abort();
        }
    }
}
