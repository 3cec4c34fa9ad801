/*
 * An ApplicationException subtype that only passes its message to the base class.
 */
using System;

namespace TELDAREL
{
    public class ForcedUpgradeException : ApplicationException
    {
        public ForcedUpgradeException(string message) : base(message) { }
    }
}
