using System;

namespace OmniVest
{
    /// <summary>
    /// Versions exchanged with clients; CurrentVersion is a mutable static field, so any assignment
    /// changes what the service reports.
    /// </summary>
    public static class ProtocolInfo
    {
        // 2013 release
        public static Version Version1 = new Version(2012, 1, 1); // WCF - Partial Portfolio support (StrategyInfo gained SYMBOL field)
        public static Version Version2 = new Version(2012, 1, 2); // WCF - DataSets added to PositionInfo and OrderInfo
        public static Version Version3 = new Version(2013, 1, 1); // WCF - Portfolio Management Release ~ 3/2013

        // 2014 release
        public static Version Version4 = new Version(2013, 1, 2); // WCF - PortfolioInfo, AccountInfo added to OrderInfo and PositionInfo; Removed OrderSide, Added Quantity on OrderInfo and PositionInfo
                
        public static Version CurrentVersion = Version4; // Version used by service
    }
}
